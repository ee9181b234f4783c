' Stand-in: small working replacements for the other assemblies that src/ imports, which can't be
' had here. Only the members that src/ calls.

Namespace com.sap.bi.et.common
    Public Class appl
        Public Class Log
            Public Shared ReadOnly Trace As New LogChannel("Trace")
            Public Shared ReadOnly Debug As New LogChannel("Debug")
        End Class
    End Class

    ''' <summary>Writes each message to standard error.</summary>
    Public Class LogChannel
        Private mName As String
        Public Sub New(ByVal iName As String)
            mName = iName
        End Sub
        Public Sub Fail(ByVal iMessage As String, ByVal iDetail As String)
            Console.Error.WriteLine(mName & ": " & iMessage & " " & iDetail)
        End Sub
        Public Sub Exception(ByVal iMessage As String, ByVal iEx As Exception)
            Fail(iMessage, iEx.Message)
        End Sub
        Public Sub Assert(ByVal iCondition As Boolean, ByVal iMessage As String, ByVal iDetail As String)
            If Not iCondition Then Fail(iMessage, iDetail)
        End Sub
    End Class

    Public Class BExFileServices
        Public Shared Function FileToStringFN(ByVal iPath As String) As String
            Return IO.File.ReadAllText(iPath)
        End Function
    End Class
End Namespace

Namespace com.sap.bi.et.common.BExControls2
    Public Class BExComboItem
        Public Key As String
        Public Text As String
        Public Image As Image
        Public Indent As Integer
        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class
End Namespace

Namespace com.sap.bi.et.wad.ui.Forms
    Public Class UserControl
        Inherits System.Windows.Forms.UserControl
    End Class
    Public Class NumericUpDown
        Inherits System.Windows.Forms.NumericUpDown
    End Class
    Public Class RichTextBox
        Inherits System.Windows.Forms.RichTextBox
    End Class
End Namespace

Namespace com.sap.bi.et.wad.ui.Controls
    ''' <summary>An owner-drawn list of BExComboItem, each drawn with its image, indented.</summary>
    Public Class BExImageListBox
        Inherits ComboBox

        Public Sub Add(ByVal iIndex As Integer, ByVal iKey As String, ByVal iText As String, ByVal iImage As Image, ByVal iIndent As Integer)
            Dim item As New com.sap.bi.et.common.BExControls2.BExComboItem With {.Key = iKey, .Text = iText, .Image = iImage, .Indent = iIndent}
            If iIndex = -1 Then iIndex = Items.Count
            Items.Insert(iIndex, item)
        End Sub

        Public Function ItemSafe(ByVal iKey As String) As com.sap.bi.et.common.BExControls2.BExComboItem
            For Each item As com.sap.bi.et.common.BExControls2.BExComboItem In Items
                If item.Key = iKey Then Return item
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            e.DrawBackground()
            If e.Index >= 0 Then
                Dim item As com.sap.bi.et.common.BExControls2.BExComboItem = Items(e.Index)
                Dim x As Integer = e.Bounds.X + 12 * item.Indent
                If item.Image IsNot Nothing Then
                    e.Graphics.DrawImage(item.Image, x, e.Bounds.Y)
                    x += item.Image.Width + 2
                End If
                TextRenderer.DrawText(e.Graphics, item.Text, e.Font, New Point(x, e.Bounds.Y), e.ForeColor)
            End If
            MyBase.OnDrawItem(e)
        End Sub
    End Class
End Namespace

Namespace com.sap.bi.et.wad.RTFIntellisense
    Public Class WADRTFISEditor
        Inherits com.sap.bi.et.wad.ui.Forms.RichTextBox
        Public Property ChecksOff As Boolean
    End Class
End Namespace

Namespace com.sap.bi.et.wad.WADConst.Resources
    Public Class WADImages
        ''' <summary>A blank placeholder for the item's image.</summary>
        Public Shared Function WADMDImage(ByVal iObjectCat As String, ByVal iMDItemType As String) As Image
            Return New Bitmap(16, 16)
        End Function
    End Class
End Namespace

Namespace com.sap.bi.et.wad.WADConst
    Public Class BINamespaceManager
        Public Shared ReadOnly xmlnsmgr As Xml.XmlNamespaceManager = NewManager()
        Private Shared Function NewManager() As Xml.XmlNamespaceManager
            Dim mgr As New Xml.XmlNamespaceManager(New Xml.NameTable)
            mgr.AddNamespace("bi", "urn:bi")
            Return mgr
        End Function
    End Class

    ''' <summary>Keeps, for each element of the tag list, its name and its short name attribute.</summary>
    Public Class WADShortNames
        Private Shared ReadOnly ShortNames As New Collections.Generic.Dictionary(Of String, String)
        Public Shared Sub InitShortNames(ByVal iDoc As Xml.XmlDocument, ByVal iNsMgr As Xml.XmlNamespaceManager)
            For Each element As Xml.XmlElement In iDoc.SelectNodes("//*[@shortname]", iNsMgr)
                ShortNames(element.Name) = element.GetAttribute("shortname")
            Next
        End Sub
    End Class
End Namespace
