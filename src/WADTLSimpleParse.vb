''' <summary>
''' Parses a template's text into a tree of tags, after taking its comments out. The positions of
''' the tree refer to that cleansed text; OffsetList maps them to and from the text given.
''' </summary>
Public Class WADTLSimpleParse

    Private Shared sRegExComment As New Text.RegularExpressions.Regex("<!--[\s\S]*?(-->|$)")
    Private Shared sRegExTag As New Text.RegularExpressions.Regex("<(/?)(([A-Za-z0-9_.-]*):)?([A-Za-z_][A-Za-z0-9_.-]*)((?:[^<>""']|""[^""]*""|'[^']*')*?)(/?)>")
    Private Shared sRegExName As New Text.RegularExpressions.Regex("\sname\s*=\s*(""([^""]*)""|'([^']*)')")

    Public Shared ParseTreeRoot As WADTLSimpleParseToken
    Public Shared OffsetList As WADTLOffsetList

    Public Shared Sub BuildTree(ByVal iText As String)
        OffsetList = New WADTLOffsetList
        Dim cleansed As New Text.StringBuilder
        Dim orgpos As Integer = 0
        For Each comment As Text.RegularExpressions.Match In sRegExComment.Matches(iText)
            cleansed.Append(iText, orgpos, comment.Index - orgpos)
            OffsetList.Add(cleansed.Length, comment.Length)
            orgpos = comment.Index + comment.Length
        Next
        cleansed.Append(iText, orgpos, iText.Length - orgpos)

        ParseTreeRoot = New WADTLSimpleParseToken With {.Endpos = cleansed.Length - 1}
        ' The open tags, the root first.
        Dim open As New List(Of WADTLSimpleParseToken)
        open.Add(ParseTreeRoot)
        For Each tag As Text.RegularExpressions.Match In sRegExTag.Matches(cleansed.ToString)
            If tag.Groups(1).Value = "/" Then
                For i As Integer = open.Count - 1 To 1 Step -1
                    If open(i).Prefix = tag.Groups(3).Value AndAlso open(i).Localname = tag.Groups(4).Value Then
                        open(i).Endpos = tag.Index + tag.Length - 1
                        CloseLeftOpen(open, i + 1)
                        open.RemoveRange(i, open.Count - i)
                        Exit For
                    End If
                Next
            Else
                Dim token As New WADTLSimpleParseToken With {.Startpos = tag.Index, .Endpos = tag.Index + tag.Length - 1, _
                    .Prefix = tag.Groups(3).Value, .Localname = tag.Groups(4).Value, .Parent = open(open.Count - 1)}
                Dim name As Text.RegularExpressions.Match = sRegExName.Match(tag.Groups(5).Value)
                token.Name = name.Groups(2).Value & name.Groups(3).Value
                token.Parent.Children.Add(token)
                If tag.Groups(6).Value = "" Then open.Add(token)
            End If
        Next
        CloseLeftOpen(open, 1)
    End Sub

    ''' <summary>
    ''' Tags from iFrom on were left open: each ends at its own ">", so what was parsed as its
    ''' children moves up to its parent.
    ''' </summary>
    Private Shared Sub CloseLeftOpen(ByVal iOpen As List(Of WADTLSimpleParseToken), ByVal iFrom As Integer)
        For i As Integer = iOpen.Count - 1 To iFrom Step -1
            For Each child As WADTLSimpleParseToken In iOpen(i).Children
                child.Parent = iOpen(i - 1)
            Next
            iOpen(i - 1).Children.AddRange(iOpen(i).Children)
            iOpen(i).Children.Clear()
        Next
    End Sub
End Class

''' <summary>Where comments were taken out of a text: each at a cleansed position, with its length.</summary>
Public Class WADTLOffsetList
    Private mCleansedPos As New List(Of Integer)
    Private mLength As New List(Of Integer)

    Friend Sub Add(ByVal iCleansedPos As Integer, ByVal iLength As Integer)
        mCleansedPos.Add(iCleansedPos)
        mLength.Add(iLength)
    End Sub

    Public Function CleansedPosToOrgPos(ByVal iPos As Integer) As Integer
        Dim orgpos As Integer = iPos
        For i As Integer = 0 To mCleansedPos.Count - 1
            If mCleansedPos(i) <= iPos Then orgpos += mLength(i)
        Next
        Return orgpos
    End Function

    ''' <summary>A position within a comment maps to the position after it.</summary>
    Public Function OrgPosToCleansedPos(ByVal iPos As Integer) As Integer
        Dim removed As Integer = 0
        For i As Integer = 0 To mCleansedPos.Count - 1
            If iPos < mCleansedPos(i) + removed Then Exit For
            If iPos < mCleansedPos(i) + removed + mLength(i) Then Return mCleansedPos(i)
            removed += mLength(i)
        Next
        Return iPos - removed
    End Function
End Class

''' <summary>A tag of the parse tree; Startpos is its "<", Endpos the ">" that ends it, both inclusive.</summary>
Public Class WADTLSimpleParseToken
    Public Startpos As Integer
    Public Endpos As Integer
    Public Children As New List(Of WADTLSimpleParseToken)
    Public Parent As WADTLSimpleParseToken
    Public Prefix As String
    Public Localname As String
    ''' <summary>The tag's name attribute, or an empty string.</summary>
    Public Name As String

    Friend Function Fits(ByVal iToken As WADTLToken) As Boolean
        Return Prefix = iToken.Prefix AndAlso Localname = iToken.Localname
    End Function

    Friend Function GetViaNthSibling(ByVal iToken As WADTLToken) As WADTLSimpleParseToken
        Dim fitting As List(Of WADTLSimpleParseToken) = Children.FindAll(Function(child) child.Fits(iToken))
        If iToken.NoSibling < fitting.Count Then Return fitting(iToken.NoSibling)
        Return Nothing
    End Function

    Friend Function GetViaNthChild(ByVal iToken As WADTLToken) As WADTLSimpleParseToken
        If iToken.NoChild < Children.Count AndAlso Children(iToken.NoChild).Fits(iToken) Then Return Children(iToken.NoChild)
        Return Nothing
    End Function

    Friend Function GetViaAnyChild(ByVal iToken As WADTLToken) As WADTLSimpleParseToken
        Return Children.Find(Function(child) child.Fits(iToken))
    End Function

    ''' <summary>The one tag in the subtree that fits the token and whose name is its ID.</summary>
    Friend Function GetUniqueIDedTag(ByVal iToken As WADTLToken) As WADTLSimpleParseToken
        Dim found As New List(Of WADTLSimpleParseToken)
        AddIDed(iToken, found)
        If found.Count = 1 Then Return found(0)
        Return Nothing
    End Function

    Private Sub AddIDed(ByVal iToken As WADTLToken, ByVal iFound As List(Of WADTLSimpleParseToken))
        For Each child As WADTLSimpleParseToken In Children
            If child.Fits(iToken) AndAlso child.Name = iToken.ID Then iFound.Add(child)
            child.AddIDed(iToken, iFound)
        Next
    End Sub

    ''' <summary>The tag location path from the outermost tag down to this one.</summary>
    Public Function TLPath() As String
        Dim index As Integer = Parent.Children.IndexOf(Me)
        Dim sameName As Integer = Parent.Children.GetRange(0, index).FindAll(Function(sibling) sibling.Prefix = Prefix _
            AndAlso sibling.Localname = Localname).Count
        Dim pathStep As String = TLStep(If(Prefix = "", "", Prefix & ":") & Localname, sameName, index, Name)
        If Parent.Parent Is Nothing Then Return pathStep
        Return Parent.TLPath() & "/" & pathStep
    End Function

    ''' <summary>One step of a tag location path: name[S|C|@id="ID"], the ID only where there is one.</summary>
    Friend Shared Function TLStep(ByVal iName As String, ByVal iSameNameIndex As Integer, ByVal iChildIndex As Integer, ByVal iID As String) As String
        Return iName & "[" & iSameNameIndex & "|" & iChildIndex & "|" & If(iID = "", "", "@id=""" & iID & """") & "]"
    End Function
End Class
