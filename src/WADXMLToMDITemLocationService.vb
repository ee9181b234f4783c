''' <summary>Finds a template's data providers, items and commands, with their tag location paths.</summary>
Public Class WADXMLToMDITemLocationService

    Public Class WADMDItemLocation
        ''' <summary>"data_provider", "item" or "command".</summary>
        Public OBJECTCAT As String
        Public MDITEMTYPE As String
        Public ID As String
        ''' <summary>How many data providers, items and commands enclose this one.</summary>
        Public DEPTH As Integer
        Public TagLocation As String
    End Class

    Private Const sMDItemXPath As String = "local-name()='DATA_PROVIDER' or local-name()='ITEM' or local-name()='COMMAND'"

    ''' <summary>Each data provider, item and command in document order; Nothing where there is none.</summary>
    Public Shared Function getObjectKeyList(ByVal iXMLDoc As Xml.XmlDocument) As WADMDItemLocation()
        Dim locations As New List(Of WADMDItemLocation)
        For Each element As Xml.XmlElement In iXMLDoc.SelectNodes("//*[" & sMDItemXPath & "]")
            locations.Add(New WADMDItemLocation With {.OBJECTCAT = element.LocalName.ToLower, _
                .MDITEMTYPE = element.GetAttribute("type"), .ID = element.GetAttribute("name"), _
                .DEPTH = element.SelectNodes("ancestor::*[" & sMDItemXPath & "]").Count, .TagLocation = TLPath(element)})
        Next
        If locations.Count = 0 Then Return Nothing
        Return locations.ToArray
    End Function

    ''' <summary>The element's tag location path, counted among element siblings.</summary>
    Private Shared Function TLPath(ByVal iElement As Xml.XmlElement) As String
        Dim sameName As Integer = iElement.SelectNodes("preceding-sibling::*[name()='" & iElement.Name & "']").Count
        Dim pathStep As String = WADTLSimpleParseToken.TLStep(iElement.Name, sameName, _
            iElement.SelectNodes("preceding-sibling::*").Count, iElement.GetAttribute("name"))
        If TypeOf iElement.ParentNode IsNot Xml.XmlElement Then Return pathStep
        Return TLPath(iElement.ParentNode) & "/" & pathStep
    End Function
End Class
