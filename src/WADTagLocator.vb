' Resolves a slash-separated tag-location path to a token of the parse tree that WADTLSimpleParse
' builds from editor text, and can select that tag in a rich text box. ParseTLPath turns each path
' segment into a WADTLToken, linking the segments through next and Parent. WADTLStrategy1 first
' anchors on the deepest segment carrying an ID and hands the rest of the path to WADTLStrategy2.
' WADTLStrategy2 walks the tree by sibling number, child number or any matching child, with
' backtracking. The tree and offset list are shared state in WADTLSimpleParse, so BuildTree must
' run on the current text before a lookup.
Imports com.sap.bi.et.common

Public Class WADTagLocator

    Private Shared sRegExTLToken As New Text.RegularExpressions.Regex("^(([A-Za-z0-9_]*):)?([A-Za-z0-9_]+)\[(\d*)\|(\d*)\|(@id=""([^""]*)"")?\s*(@name=""([^""]*)"")?\s*(@type=""([^""]*)"")?\s*\]$")

    Public Shared Function LocateTagHead(ByVal iPath As String) As Integer
        ' Uses the parse tree WADTLSimpleParse already holds, so BuildTree must have run for the
        ' same text. Returns the token's start position in the cleansed text, or -1 when none is
        ' found.
        Dim pretoken As WADTLSimpleParseToken = LocateTagToken(iPath, WADTLSimpleParse.ParseTreeRoot)

        If pretoken Is Nothing Then
            Return -1
        End If

        Return pretoken.Startpos

    End Function

    Public Shared Function PositionCursorOnTag(ByVal iTLPath As String, ByVal iRTFControl As RichTextBox) As WADTLSimpleParseToken
        ' Paths starting with "||" are not resolved and give Nothing without touching the control.
        If iTLPath.StartsWith("||") Then
            Return Nothing
        End If
        WADTLSimpleParse.BuildTree(iRTFControl.Text)
        Dim pretoken As WADTLSimpleParseToken = LocateTagToken(iTLPath, WADTLSimpleParse.ParseTreeRoot)
        If pretoken IsNot Nothing Then
            ' The tree stores positions in cleansed text, so the start is mapped back to a
            ' position in the control's own text before five characters are selected there.
            iRTFControl.SelectionStart = WADTLSimpleParse.OffsetList.CleansedPosToOrgPos(pretoken.Startpos)
            iRTFControl.SelectionLength = 5
        End If
        Return pretoken
    End Function

    Public Shared Function LocateTagToken(ByVal iTLPath As String, ByVal iParseTree As WADTLSimpleParseToken) As WADTLSimpleParseToken
        iTLPath = iTLPath.Trim
        Dim token As WADTLToken = ParseTLPath(iTLPath)
        Return WADTLStrategy1.GetToken(token, iParseTree)
    End Function
    '
    Public Shared Function LocateTagToken(ByVal iCleansedPos As Integer, ByVal iParseTree As WADTLSimpleParseToken) As WADTLSimpleParseToken

        ' Descends to the deepest token whose inclusive range Startpos..Endpos contains the
        ' position. For example, with root 0-100 and child 10-20, position 15 recurses into the
        ' child. If no child covers the position, the enclosing token is returned. A position past
        ' a token's end is logged and that token returned; a position before its start gives
        ' Nothing.
        If iParseTree.Startpos <= iCleansedPos And iParseTree.Endpos >= iCleansedPos Then
            If iParseTree.Children Is Nothing OrElse iParseTree.Children.Count = 0 Then
                Return iParseTree
            Else
                For Each lptoken As WADTLSimpleParseToken In iParseTree.Children
                    If lptoken.Startpos <= iCleansedPos AndAlso _
                                lptoken.Endpos >= iCleansedPos Then
                        Return LocateTagToken(iCleansedPos, lptoken)
                    End If
                Next
                Return iParseTree
            End If
        Else
            If iParseTree.Endpos < iCleansedPos Then
                appl.Log.Debug.Fail("Past end? ", "")
                Return iParseTree
            End If
            Return Nothing
        End If
    End Function
    '
    Private Shared Function ParseTLPath(ByVal iTLPath As String) As WADTLToken

        Dim currenttl As String
        Dim childtl As String

        ' Only the first "/" splits, so the remainder, with any further segments, is parsed
        ' recursively as the next token.
        If iTLPath.IndexOf("/") <> -1 Then
            currenttl = iTLPath.Substring(0, iTLPath.IndexOf("/"))
            childtl = iTLPath.Substring(iTLPath.IndexOf("/") + 1)
        Else
            currenttl = iTLPath
            childtl = Nothing
        End If
        ' Single quotes become double quotes because the regex accepts attribute values only in
        ' double quotes.
        currenttl = currenttl.Replace("'"c, """"c)
        'here the currenttl=</@namespace:tagname[1|1|@id="id"/@name="name"]>

        Dim lsMatch As Text.RegularExpressions.Match = sRegExTLToken.Match(currenttl)

        appl.Log.Debug.Assert(lsMatch.Success, "No information provided", "")
        If lsMatch.Success Then
            Dim token As WADTLToken

            token = New WADTLToken

            token.Prefix = lsMatch.Groups(2).Value
            token.Localname = lsMatch.Groups(3).Value
            ' The first bracket number is the sibling count and the second the child count; both
            ' fields must hold digits for Integer.Parse to succeed. Example: b:item[2|3|@id='x']
            ' gives prefix b, local name item, NoSibling 2, NoChild 3 and ID x.
            token.NoChild = Integer.Parse(lsMatch.Groups(5).Value)
            token.NoSibling = Integer.Parse(lsMatch.Groups(4).Value)
            token.ID = lsMatch.Groups(7).Value
            ' A name attribute wins over a type attribute; NameType stays Nothing when neither is
            ' present.
            If String.Empty <> lsMatch.Groups(9).Value Then
                token.NameType = lsMatch.Groups(9).Value
            ElseIf String.Empty <> lsMatch.Groups(11).Value Then
                token.NameType = lsMatch.Groups(11).Value
            End If
            If childtl IsNot Nothing Then
                token.next = ParseTLPath(childtl)
                token.next.Parent = token
            Else
                token.next = Nothing
            End If
            Return token
        End If

        ' A segment the regex rejects yields Nothing after the debug assertion.
        Return Nothing

    End Function


End Class
''' <summary>
''' Holds one parsed path segment, with next pointing to the following segment and Parent back to
''' the previous one, so a path forms a doubly linked chain. StartPos and FoundPos are the search
''' start and result of the regex-based locators.
''' </summary>
Friend Class WADTLToken
    Friend Parent As WADTLToken
    Friend [next] As WADTLToken
    Friend Prefix As String
    Friend Localname As String
    Friend NoChild As Integer
    Friend NoSibling As Integer
    Friend AlternativeTagName As String
    Friend NameType As String
    Friend ID As String

    Friend StartPos As Integer = 0
    Friend FoundPos As Integer = -1

    '
    Friend ReadOnly Property fullname() As String
        Get
            Return Prefix & ":" & Localname
        End Get
    End Property
    '
    Friend ReadOnly Property HasID() As Boolean
        Get
            Return String.Empty <> ID
        End Get
    End Property
    '
    Friend Function GetLowestIDed() As WADTLToken
        ' The tail is searched first, so the last segment in the chain that has an ID wins. For
        ' A(id)/B/C(id) it returns C; for A(id)/B it returns A.
        If [next] IsNot Nothing Then
            Dim trytoken As WADTLToken = [next].GetLowestIDed
            If trytoken IsNot Nothing Then
                Return trytoken
            End If
        End If
        If HasID Then
            Return Me
        Else
            Return Nothing
        End If
    End Function
    '
    Friend Function LocateViaId(ByVal iText As String) As Boolean
        appl.Log.Debug.Assert(HasID, "No information provided", "")

        ' The pattern matches an opening tag with this token's prefixed name whose name attribute
        ' equals the regex-escaped ID.
        Dim iRegExText As String = "<" & fullname & "\s+name=""" & Text.RegularExpressions.Regex.Escape(ID) & """"
        Dim iRegEx As New Text.RegularExpressions.Regex(iRegExText)
        Dim lColl As Text.RegularExpressions.MatchCollection = iRegEx.Matches(iText, StartPos)
        ' Only exactly one match from StartPos counts; zero or several matches report not found.
        If lColl.Count = 1 Then
            FoundPos = lColl(0).Index
            Return True
        Else
            Return False
        End If

    End Function


    '
    Friend Function LocateViaStartEqualChild(ByVal iText As String, ByVal iStart As Integer) As Boolean
        appl.Log.Debug.Assert(HasID, "No information provided", "")

        Dim iRegExText As String = "<" & fullname & "\s+name=""" & Text.RegularExpressions.Regex.Escape(ID) & """"
        Dim iRegEx As New Text.RegularExpressions.Regex(iRegExText)
        Dim lColl As Text.RegularExpressions.MatchCollection = iRegEx.Matches(iText, StartPos)
        If lColl.Count = 1 Then
            FoundPos = lColl(0).Index
            Return True
        Else
            Return False
        End If

    End Function


    Public Function ToString() As String
        ' With NoChild 3, NoSibling 2, ID x and no NameType this gives b:item[3|2]{x/}.
        Return fullname & "[" & NoChild.ToString & "|" & NoSibling.ToString & "]{" & ID & "/" & NameType & "}"
    End Function
End Class
'
Friend Class WADTLStrategy2
    ''' <summary>
    ''' A Nothing path means every segment has been matched, so the current node is the result.
    ''' Otherwise the nth sibling, the nth child and any matching child are tried in turn, each
    ''' followed by a recursive match of the remaining path; the first full match wins. If all three
    ''' fail and more segments follow, this segment is skipped and the rest is matched from the same
    ''' node.
    ''' </summary>
    Friend Shared Function GetToken(ByVal iTLPath As WADTLToken, ByVal iParseTree As WADTLSimpleParseToken) As WADTLSimpleParseToken
        If iTLPath Is Nothing Then
            Return iParseTree
        End If

        Dim result As WADTLSimpleParseToken

        result = iParseTree.GetViaNthSibling(iTLPath)
        If result IsNot Nothing Then
            Dim trytoken As WADTLSimpleParseToken

            trytoken = GetToken(iTLPath.next, result)
            If trytoken IsNot Nothing Then
                Return trytoken
            End If
        End If

        result = iParseTree.GetViaNthChild(iTLPath)
        If result IsNot Nothing Then
            Dim trytoken As WADTLSimpleParseToken

            trytoken = GetToken(iTLPath.next, result)
            If trytoken IsNot Nothing Then
                Return trytoken
            End If
        End If
        result = iParseTree.GetViaAnyChild(iTLPath)
        If result IsNot Nothing Then
            Dim trytoken As WADTLSimpleParseToken

            trytoken = GetToken(iTLPath.next, result)
            If trytoken IsNot Nothing Then
                Return trytoken
            End If
        End If

        If iTLPath.next Is Nothing Then Return Nothing
        Return GetToken(iTLPath.next, iParseTree)
    End Function
End Class
'
Friend Class WADTLStrategy1
    Friend Shared Function GetToken(ByVal iTLPath As WADTLToken, ByVal iParseTree As WADTLSimpleParseToken) As WADTLSimpleParseToken

        ' With an ID in the path, resolution starts from the tag GetUniqueIDedTag returns for the
        ' deepest IDed segment, and only the segments after it are walked. Without an ID, or when
        ' no tag is returned, the whole path is walked from the given tree.
        Dim IDToken As WADTLToken = iTLPath.GetLowestIDed()
        If IDToken IsNot Nothing Then
            Dim IDParseToken As WADTLSimpleParseToken = iParseTree.GetUniqueIDedTag(IDToken)
            If IDParseToken IsNot Nothing Then
                Return WADTLStrategy2.GetToken(IDToken.next, IDParseToken)
            End If
        End If
        Return WADTLStrategy2.GetToken(iTLPath, iParseTree)
    End Function

    Friend Shared Function GetID(ByVal iToken As WADTLToken, ByVal iTokenTree As WADTLSimpleParseToken, ByVal iText As String) As Boolean
        ' Always returns False.
        Return False
    End Function
    '
    Friend Function BestTokenPos(ByVal iList As Collection, ByVal iText As String) As Integer
        ' Walks the 1-based collection from the end and returns the index of the last token that
        ' has an ID and is found by LocateViaId, which also sets that token's FoundPos. Returns -1
        ' when no token qualifies.
        For i As Integer = iList.Count To 1 Step -1
            If DirectCast(iList(i), WADTLToken).HasID AndAlso DirectCast(iList(i), WADTLToken).LocateViaId(iText) Then
                Return i
            End If

        Next
        Return -1
    End Function


End Class
