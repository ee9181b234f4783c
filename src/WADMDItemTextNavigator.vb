' A navigator control lists metadata item locations from an XML document in an image combo box. It
' pairs the combo with a numeric spinner whose value is kept equal to the negated combo index.
' SetDocument rebuilds the list and restores the previous selection. Choosing a combo entry raises
' NavigateTo with that entry's tag location, while GoNext, GoPrev and spinner changes move the
' combo selection. The mUpdateByMe flag marks changes the control makes itself, so the two change
' handlers do not feed back into each other. mInitialized keeps spinner changes inert until Load
' has run.
Imports com.sap.bi.et.common
Imports com.sap.bi.et.common.BExControls2

Partial Public Class WADMDItemTextNavigator

    Inherits com.sap.bi.et.wad.ui.Forms.UserControl

    Public Class WADMDItemTextNavigatorEventArgs

        ''' <summary>
        ''' Tag location of the entry chosen in the combo box, taken from that entry's key.
        ''' </summary>
        Public TagLocation As String
        Public Found As Boolean
        Friend Sub New(ByVal iTL As String)
            TagLocation = iTL
        End Sub
    End Class
    Public Delegate Sub NavigateToEventHandler(ByVal sender As Object, ByVal iTagLocation As WADMDItemTextNavigatorEventArgs)


    Public Event NavigateTo As NavigateToEventHandler

    ''' <summary>
    ''' Set in Load; until then spinner value changes are ignored.
    ''' </summary>
    Private mInitialized As Boolean = False
    ''' <summary>
    ''' True while this control changes the combo or spinner itself, so the change handlers skip
    ''' their reactions and NavigateTo is not raised.
    ''' </summary>
    Private mUpdateByMe As Boolean = False
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.


    End Sub
    Public Sub SetDocument(ByVal ixmldoc As Xml.XmlDocument)
        Call UpdateComboBox(ixmldoc)
    End Sub


    ''' <summary>
    ''' Lowering the spinner selects a higher combo index because the spinner holds the negated
    ''' index; at Minimum, which is the last entry, nothing happens.
    ''' </summary>
    Public Sub GoNext()
        If nudMDItem.Value > nudMDItem.Minimum Then
            nudMDItem.Value -= 1
        End If
    End Sub
    ''' <summary>
    ''' Raising the spinner toward 0 moves the selection back toward the first entry; at 0, the
    ''' first entry, nothing happens.
    ''' </summary>
    Public Sub GoPrev()

        If nudMDItem.Value < 0 Then
            nudMDItem.Value += 1
        End If

    End Sub

#Region " Updating Combo Boxes"

    Private Sub UpdateComboBox(ByVal ixmldoc As Xml.XmlDocument)
        Dim mditemlocations() As WADXMLToMDITemLocationService.WADMDItemLocation = WADXMLToMDITemLocationService.getObjectKeyList(ixmldoc)

        ' The old selection's key and index are remembered so the same entry, or the same
        ' position, can be selected again after the rebuild; with no selection the key stays
        ' Nothing and the index -1.
        Dim ilastselectedIndex As Integer = -1
        Dim ilastselectedTagloc As String
        If cmbMDItems.SelectedItem IsNot Nothing Then
            ilastselectedTagloc = DirectCast(cmbMDItems.SelectedItem, BExComboItem).Key
            ilastselectedIndex = cmbMDItems.SelectedIndex
        End If

        Call ClearItemTagCombo()
        cmbMDItems.BeginUpdate()
        With cmbMDItems
            Dim lshow As Short = 0

            If mditemlocations IsNot Nothing Then
                For Each mditemlocation As WADXMLToMDITemLocationService.WADMDItemLocation In mditemlocations
                    Dim itext As String
                    Try
                        ' Commands show as "command:" plus their type; data providers and items
                        ' show their ID, or their type and a colon when the ID is empty, e.g. type
                        ' x with no ID gives "x:". Other categories are only reported through the
                        ' trace log.
                        Select Case (mditemlocation.OBJECTCAT)
                            Case "command"
                                itext = "command:" & mditemlocation.MDITEMTYPE
                            Case "data_provider", "item"
                                If mditemlocation.ID <> String.Empty Then
                                    itext = mditemlocation.ID
                                Else
                                    itext = mditemlocation.MDITEMTYPE & ":" & mditemlocation.ID
                                End If
                            Case Else
                                appl.Log.Trace.Fail("Unkown Itemcat" & mditemlocation.OBJECTCAT, "")
                        End Select
                        Dim iimage As Drawing.Image = WADConst.Resources.WADImages.WADMDImage(mditemlocation.OBJECTCAT, _
                                                                                mditemlocation.MDITEMTYPE)

                        Dim iTagLocStr As String = mditemlocation.TagLocation
                        ' Entries without a tag location are skipped because the tag location
                        ' becomes the entry key that selection and NavigateTo rely on.
                        If iTagLocStr Is Nothing Or iTagLocStr = "" Then
                            Continue For
                        End If
                        .Add(-1, iTagLocStr, itext, iimage, mditemlocation.DEPTH)

                    Catch ex As Xml.XmlException
                        appl.Log.Debug.Exception("$ Error During AddItemTagtoCombo", ex)

                    End Try

                Next
            End If


        End With
        'zeigt die letzte selektierte position im document wenn vorhanden
        mUpdateByMe = True
        ' The spinner range is -(count-1) to 0, e.g. 5 entries give Minimum -4; an empty list
        ' keeps Minimum at 0.
        nudMDItem.Minimum = Math.Min(-cmbMDItems.Items.Count + 1, 0)
        ' Reselection runs with mUpdateByMe set, so a rebuild neither raises NavigateTo nor lets
        ' the spinner handler reselect.
        Call SelectItemTagInCombo(ilastselectedTagloc, ilastselectedIndex)
        mUpdateByMe = False
        cmbMDItems.EndUpdate()
        cmbMDItems.Invalidate()

    End Sub
#End Region
    Private Sub ClearAll()
        Call ClearItemTagCombo()

    End Sub


    Private Sub ClearItemTagCombo()
        With cmbMDItems
            .Items.Clear()
            .Text = ""
        End With
    End Sub

#Region " Selecting in Combo"

    ''' <summary>
    ''' The entry is chosen in a fixed order: the first entry when neither key nor index is given,
    ''' then the entry whose key matches iKey, then the entry at iIndex if it is in range, and
    ''' finally the first entry as a fallback. Returns True only when one of the first three cases
    ''' applied. Every branch that selects also sets the spinner to the negated index, e.g. index 3
    ''' gives -3.
    ''' </summary>
    Private Function SelectItemTagInCombo(ByVal iKey As String _
                    , Optional ByVal iIndex As Integer = -1) As Boolean
        If iKey Is Nothing And iIndex = -1 And cmbMDItems.Items.Count > 0 Then
            cmbMDItems.SelectedItem = cmbMDItems.Items(0)
            nudMDItem.Value = 0
            Return True
        End If
        If iKey IsNot Nothing Then
            Dim aitem As BExComboItem = cmbMDItems.ItemSafe(iKey)
            If aitem IsNot Nothing Then
                cmbMDItems.SelectedItem = aitem
                nudMDItem.Value = -(cmbMDItems.Items.IndexOf(aitem))
                Return True
            End If
        End If
        If iIndex <> -1 And iIndex < cmbMDItems.Items.Count Then
            cmbMDItems.SelectedIndex = iIndex
            nudMDItem.Value = -(iIndex)
            Return True
        End If

        If cmbMDItems.Items.Count > 0 Then
            cmbMDItems.SelectedItem = cmbMDItems.Items(0)
            nudMDItem.Value = 0
        End If

        Return False
    End Function
#End Region

    Private Sub WADMDItemTextNavigator_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        cmbMDItems.MaxDropDownItems = 16
        mInitialized = True
    End Sub

    Private Sub cmbMDItems_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbMDItems.SelectedIndexChanged
        If mUpdateByMe Then Return

        Dim iTLPath As String = DirectCast(cmbMDItems.SelectedItem, BExComboItem).Key
        mUpdateByMe = True
        ' The spinner is synced under mUpdateByMe so its ValueChanged handler does not set the
        ' combo index a second time.
        nudMDItem.Value = -cmbMDItems.SelectedIndex
        mUpdateByMe = False

        RaiseEvent NavigateTo(Me, New WADMDItemTextNavigatorEventArgs(iTLPath))
    End Sub

    Private Sub nudMDItem_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles nudMDItem.ValueChanged
        Try

            If Not mInitialized Or mUpdateByMe Then Return
            Dim iIndex As Integer = CInt(nudMDItem.Value)
            ' A spinner value v maps to combo index -v, e.g. -2 selects the third entry. When v is
            ' not below the item count, as with value 0 on an empty list, only Minimum is
            ' recomputed.
            If iIndex < cmbMDItems.Items.Count Then
                cmbMDItems.SelectedIndex = -iIndex
            Else
                nudMDItem.Minimum = Math.Min(-cmbMDItems.Items.Count + 1, 0)
            End If

        Catch ex As Exception
            ' Any exception from changing the selection is only written to the debug log.
            appl.Log.Debug.Fail("HERE", "")
        End Try

    End Sub

End Class
