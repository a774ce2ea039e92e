' Shows a master catalog and a device catalog as one tree view, with a description and picture for
' the selected entry and context menu commands to delete, import, expand and filter.
' InitializeCatalog stores the two catalog interfaces and builds a ucCatalog_clsUIInfo, which
' holds the filter and expansion state, then fills the tree through ReloadCatalog. Delete and
' import only raise events, and the host answers by calling ExecuteDelete or ExecuteImport.
' Delete, import and filter each store the tree's expansion, change the catalog, rebuild the whole
' tree and then restore the expansion. NodeAtMouseDown carries the chosen node name from the
' right-click or Delete key to the command that runs later.
Imports IOLDT_D
Imports IOLDT_P
Imports IOLDT_C
Imports IOLDT_IODI
Imports System.Xml
Imports System.Windows.Forms
Imports System.Drawing.Imaging
Imports System.Drawing
Imports System.ComponentModel
Imports System.Xml.XPath

Partial Public Class ucCatalog
    ''' <summary>
    ''' Master catalog; together with vDCtg_UI either may be Nothing, in which case ReloadCatalog
    ''' shows no nodes for it.
    ''' </summary>
    Private vMCtg_UI As CatalogUIInterface
    Private vDCtg_UI As CatalogUIInterface
    Private vUIInfo As ucCatalog_clsUIInfo
    Public vIni As clsIni
    ''' <summary>
    ''' Set by every expand or collapse, and cleared at the end of InitializeCatalog, so that it
    ''' marks layout changes not yet saved.
    ''' </summary>
    Public Edited As Boolean = False
    Private ShowTV As New ucCatalog_clsShowTreeView
    Private NodeKey As New ucCatalog_clsNodeKey
    ''' <summary>
    ''' Name of the right-clicked node, or of the selected node when Delete is pressed; empty after
    ''' a right-click on blank space, which makes Expand All act on the whole tree.
    ''' </summary>
    Private NodeAtMouseDown As String = ""

#Region "Initialize"
    Public Sub InitializeCatalog(ByRef MCtg_UI As CatalogUIInterface, ByRef DCtg_UI As CatalogUIInterface, ByRef XML_CatalogUIInfo As String, ByRef Ini As clsIni)
        TVCatalog.ImageList = ImageListCNP
        vMCtg_UI = MCtg_UI
        vDCtg_UI = DCtg_UI
        vIni = Ini
        vUIInfo = New ucCatalog_clsUIInfo(vMCtg_UI, vDCtg_UI)
        vUIInfo.ReadCatalogUIInfoFromXML(TVCatalog, XML_CatalogUIInfo)
        ' The first read has already given vUIInfo the state that ReloadCatalog uses for the
        ' filter button and passes to ReadDevicesToTV.
        ReloadCatalog()
        ' The saved expansion can only be applied to the tree that ReloadCatalog has built.
        vUIInfo.ReadCatalogUIInfoFromXML(TVCatalog, XML_CatalogUIInfo)
        ' Any expansion while loading raises AfterExpand, which sets Edited, so it is reset here
        ' and only later user actions count.
        Edited = False
        Texts.SetLanguage(Me)
        Texts.SetLanguageCMS(Me, CMS_TV)
        Texts.SetLanguageCMS(Me, CMS_Catalog)

    End Sub
#End Region


#Region "GUI Read"
    ''' <summary>
    ''' Rebuilds the tree from nothing, so callers that want the expansion kept must store it before
    ''' and restore it after. Master nodes are added before device nodes.
    ''' </summary>
    Public Sub ReloadCatalog()
        vUIInfo.CheckDefault()
        If vUIInfo.IsDefault Then cmdFilter.Text = msg("MasterCatalogFilterApply", "Filter") Else cmdFilter.Text = msg("MasterCatalogFilterApplied", "Filter applied")
        PanelFilter.Visible = Not vUIInfo.IsDefault

        TVCatalog.Nodes.Clear()

        If Not IsNothing(vMCtg_UI) Then ShowTV.ReadDevicesToTV(vMCtg_UI, ucCatalog_clsNodeKey.eDeviceType.Master, vUIInfo, TVCatalog)
        If Not IsNothing(vDCtg_UI) Then ShowTV.ReadDevicesToTV(vDCtg_UI, ucCatalog_clsNodeKey.eDeviceType.Device, vUIInfo, TVCatalog)
    End Sub
#End Region

#Region "Mouse"

    ''' <summary>
    ''' The node name encodes whether the node belongs to the master or the device catalog and which
    ''' variant it is, and that catalog supplies the data. An index past the end falls back to
    ''' variant 0. With two variants and index 3, 3 &gt; 1, so variant 0's description is shown. A
    ''' variant without a picture shows the NOBITMAP image.
    ''' </summary>
    Private Sub TreeViewKatalog_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVCatalog.AfterSelect
        Dim CatalogInfo As CatalogUIInterface.clsCatalogInfo
        Dim NodeName As String = e.Node.Name
        Dim NC As ucCatalog_clsNodeKey.sNodeCodes = NodeKey.GetCodesFromNode(NodeName)
        Select Case NC.DeviceType
            Case ucCatalog_clsNodeKey.eDeviceType.Device
                CatalogInfo = vDCtg_UI.GetCatalogInfoDeviceType(NodeName)
            Case ucCatalog_clsNodeKey.eDeviceType.Master
                CatalogInfo = vMCtg_UI.GetCatalogInfoDeviceType(NodeName)
            ' Nodes that are neither device nor master, such as vendor nodes, clear the
            ' description and picture.
            Case Else
                CatalogInfo = Nothing
        End Select

        If Not IsNothing(CatalogInfo) Then
            NC = NodeKey.GetCodesFromNode(e.Node.Name)
            Dim idx As Integer = NC.VariantIndex

            If idx > CatalogInfo.DeviceVariant.Length - 1 Then
                tbDeviceDescription.Text = CatalogInfo.DeviceVariant(0).Description
                If Not IsNothing(CatalogInfo.DeviceVariant(0).Picture) Then
                    PBDevicePicture.Image = CatalogInfo.DeviceVariant(0).Picture
                Else
                    PBDevicePicture.Image = ImageListPIC.Images("NOBITMAP")
                End If
            Else
                tbDeviceDescription.Text = CatalogInfo.DeviceVariant(NodeKey.GetCodesFromNode(e.Node.Name).VariantIndex).Description
                If Not IsNothing(CatalogInfo.DeviceVariant(NodeKey.GetCodesFromNode(e.Node.Name).VariantIndex).Picture) Then
                    PBDevicePicture.Image = CatalogInfo.DeviceVariant(NodeKey.GetCodesFromNode(e.Node.Name).VariantIndex).Picture
                Else
                    PBDevicePicture.Image = ImageListPIC.Images("NOBITMAP")
                End If
            End If
        Else
            tbDeviceDescription.Text = ""
            PBDevicePicture.Image = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Selecting the dragged node first makes the info pane follow the drag. Only a left-button
    ''' drag starts a copy, and the drop target receives the TreeNode itself.
    ''' </summary>
    Private Sub TreeViewKatalog_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles TVCatalog.ItemDrag
        TVCatalog.SelectedNode = e.Item
        If e.Button = Windows.Forms.MouseButtons.Left Then
            DoDragDrop(e.Item, DragDropEffects.Copy)
        End If
    End Sub

    Private Sub TreeViewKatalog_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TVCatalog.LostFocus
        TVCatalog.SelectedNode = Nothing
        tbDeviceDescription.Text = ""
        PBDevicePicture.Image = Nothing
    End Sub

    ''' <summary>
    ''' Picks the context menu items for the node under the pointer. Because the test is
    ''' isDeviceOrMaster Or Not isVendor, any name that contains "_" offers Delete, and only names
    ''' without "_" offer the import items. For example "D_x" gets Delete, while a vendor node named
    ''' without an underscore gets Import.
    ''' </summary>
    Private Sub TreeViewKatalog_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVCatalog.MouseDown
        If e.Button = MouseButtons.Right Then
            Dim p As New Point(e.X, e.Y)
            Dim node As TreeNode = CType(sender, TreeView).GetNodeAt(p)
            If Not IsNothing(node) Then
                NodeAtMouseDown = node.Name
                Dim isDeviceOrMaster As Boolean = InStr(node.Name, "D_") = 1 Or InStr(node.Name, "M_") = 1
                Dim isVendor As Boolean = InStr(node.Name, "_") = 0

                If isDeviceOrMaster Or Not isVendor Then
                    SetTSMctg(True, False, False)
                Else
                    SetTSMctg(False, True, True)
                End If

                ' A right-click does not select a TreeView node by itself, and selecting it here
                ' runs AfterSelect, so the info pane shows the clicked entry.
                SelectNode(TVCatalog, TVCatalog.Nodes, node.Name)
            Else
                NodeAtMouseDown = ""
                SetTSMctg(False, True, True)
            End If

        End If
    End Sub

    ''' <summary>
    ''' Searches depth-first and selects the node wherever it is found. The Boolean result reports
    ''' only a match directly in TNC, because the result of the recursive call is not used.
    ''' </summary>
    Private Function SelectNode(ByRef TV As TreeView, ByRef TNC As TreeNodeCollection, ByVal Name As String) As Boolean
        SelectNode = False
        If TNC.Count > 0 Then
            For Each t As TreeNode In TNC
                If t.Name = Name Then
                    TV.SelectedNode = t
                    SelectNode = True
                    Exit For
                Else
                    SelectNode(TV, t.Nodes, Name)
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Each separator follows the item above it. Both import items appear only when the
    ''' CustomFeatureMasterImport bit is set in Custom.AddIn.C8(); otherwise they stay hidden
    ''' whatever is passed.
    ''' </summary>
    Private Sub SetTSMctg(ByVal Delete As Boolean, ByVal ImportIODD As Boolean, ByVal ImportIOLM As Boolean)
        TSM_Delete.Visible = Delete
        TSM_Sep1.Visible = Delete
        If (Custom.AddIn.C8() And Custom.AddIn.CustomFeatureMasterImport) > 0 Then
            TSM_Import.Visible = ImportIODD
            TSM_ImportIOLM.Visible = ImportIOLM
            TSM_Sep2.Visible = ImportIOLM
        Else
            TSM_Import.Visible = False
            TSM_ImportIOLM.Visible = False
            TSM_Sep2.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Expands only the subtree of the right-clicked node, or the whole tree when the click hit no
    ''' node.
    ''' </summary>
    Private Sub TSM_ExpandAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSM_ExpandAll.Click
        If NodeAtMouseDown <> "" Then
            If Not IsNothing(GetNode(NodeAtMouseDown)) Then GetNode(NodeAtMouseDown).ExpandAll()
            Exit Sub
        End If
        TVCatalog.ExpandAll()
    End Sub

    Private Function GetNode(ByVal Key As String) As TreeNode
        Return GetNodeR(Key, TVCatalog.Nodes)
    End Function

    ''' <summary>
    ''' Checks every node in a collection before descending into any child, and returns the first
    ''' match or Nothing.
    ''' </summary>
    Private Function GetNodeR(ByVal Key As String, ByRef nodes As TreeNodeCollection) As TreeNode
        For Each node As TreeNode In nodes
            If node.Name = Key Then Return node
        Next
        For Each node As TreeNode In nodes
            Dim result As TreeNode = GetNodeR(Key, node.Nodes)
            If Not IsNothing(result) Then Return result
        Next
        Return Nothing
    End Function
#End Region

#Region "Mouse Delete"
    ''' <summary>
    ''' Deleting needs a clsProject, which this control does not hold, to check use; so the menu
    ''' item and the Delete key only raise this event.
    ''' </summary>
    Public Event DeleteRequired()
    ''' <summary>
    ''' ORed over every master deletion in one ExecuteDelete call and returned as its result.
    ''' </summary>
    Private ExecuteDeleteTCIUpdReq As Boolean
    ''' <summary>
    ''' Each successful deletion rebuilds the tree, so the node is looked up again by name on every
    ''' pass instead of keeping old TreeNode references. For a vendor node with three deletable
    ''' device types below it, three passes delete one type each, and the loop ends when a pass
    ''' deletes nothing or the node is gone.
    ''' </summary>
    Public Function ExecuteDelete(ByRef prj As clsProject) As Boolean
        ExecuteDeleteTCIUpdReq = False
        Windows.Forms.Cursor.Current = Cursors.WaitCursor
        vUIInfo.StoreExpantion(TVCatalog)
        Dim d As Boolean, n As TreeNode
        Do
            n = GetNode(NodeAtMouseDown)
            If IsNothing(n) Then Exit Do
            d = DeleteDTAndSubs(n, prj)
            'When a master has been deleted we need to check that no device type is selected, 
            'because below this master some device types remain
            If InStr(n.Name, "D_") = 1 Or InStr(n.Name, "M_") = 1 Then d = False
        Loop While d
        vUIInfo.RestoreExpantion(TVCatalog)
        Windows.Forms.Cursor.Current = Cursors.Default
        Return ExecuteDeleteTCIUpdReq
    End Function

    ''' <summary>
    ''' Tries the node, then each child, then each child's subtree, and stops at the first deletion.
    ''' It returns at once after ReloadCatalog because node.Nodes belongs to the discarded tree.
    ''' </summary>
    Private Function DeleteDTAndSubs(ByRef node As TreeNode, ByRef prj As clsProject) As Boolean
        If DeleteDeviceType(node.Name, prj) Then ReloadCatalog() : Return True
        For Each n As TreeNode In node.Nodes
            If DeleteDeviceType(n.Name, prj) Then ReloadCatalog() : Return True
            If DeleteDTAndSubs(n, prj) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The "D_" or "M_" prefix chooses the catalog. A type in use shows a message and returns
    ''' False, and any other name returns False. Only the result of a master deletion is kept, in
    ''' ExecuteDeleteTCIUpdReq.
    ''' </summary>
    Private Function DeleteDeviceType(ByVal id As String, ByRef prj As clsProject) As Boolean
        If Mid(id, 1, 2) = "D_" Then
            If prj.isInUse(id) Then
                MsgBox(msg("NoDeleteIfUsed", "Device type is not deleted because it is in use"), vbInformation + vbOKOnly, cTitel)
            Else
                vDCtg_UI.DeleteDeviceType(id)
                Return True
            End If
        End If
        If Mid(id, 1, 2) = "M_" Then
            If prj.isInUse(id) Then
                MsgBox(msg("NoDeleteIfUsed", "Device type is not deleted because it is in use"), vbInformation + vbOKOnly, cTitel)
            Else
                ExecuteDeleteTCIUpdReq = ExecuteDeleteTCIUpdReq Or vMCtg_UI.DeleteDeviceType(id)
                Return True
            End If
        End If
        Return False
    End Function

    Private Sub TSMCtg_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_Delete.Click
        RaiseEvent DeleteRequired()
    End Sub
    ''' <summary>
    ''' Uses the same name test as the right-click menu and copies the selected name into
    ''' NodeAtMouseDown, so that ExecuteDelete acts on the selected node.
    ''' </summary>
    Private Sub TVCatalog_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TVCatalog.KeyDown
        Select Case e.KeyCode
            Case Keys.Delete
                If IsNothing(TVCatalog.SelectedNode) Then Exit Select

                Dim isDeviceOrMaster As Boolean = InStr(TVCatalog.SelectedNode.Name, "D_") = 1 Or InStr(TVCatalog.SelectedNode.Name, "M_") = 1
                Dim isVendor As Boolean = InStr(TVCatalog.SelectedNode.Name, "_") = 0

                If isDeviceOrMaster Or Not isVendor Then
                    NodeAtMouseDown = TVCatalog.SelectedNode.Name
                    RaiseEvent DeleteRequired()
                End If
        End Select
    End Sub

#End Region

#Region "Mouse Import"
    ''' <summary>
    ''' Carries which catalog to import into; the host decides when to call ExecuteImport.
    ''' </summary>
    Public Event ImportRequired(ByVal DevType As ucCatalog_clsNodeKey.eDeviceType)
    ''' <summary>
    ''' For devices, DID and RID are passed on only when VID &gt; 0, and zeros with UNKNOWN are sent
    ''' otherwise. Only the master import sets the return value, so device imports and unknown types
    ''' return 0.
    ''' </summary>
    Public Function ExecuteImport(ByVal DevType As ucCatalog_clsNodeKey.eDeviceType, Optional ByVal VID As Integer = 0, Optional ByVal DID As Integer = 0, Optional ByVal RID As iIODI.eIOLRevision = iIODI.eIOLRevision.UNKNOWN) As Integer
        ExecuteImport = 0
        Select Case DevType
            Case ucCatalog_clsNodeKey.eDeviceType.Device
                vUIInfo.StoreExpantion(TVCatalog)
                Dim Imp As New ucCatalog_clsImport(Me)
                If VID > 0 Then
                    Imp.Import_IODD(vDCtg_UI, vUIInfo, VID, DID, RID)
                Else
                    Imp.Import_IODD(vDCtg_UI, vUIInfo, 0, 0, iIODI.eIOLRevision.UNKNOWN)
                End If
                ReloadCatalog()
                vUIInfo.RestoreExpantion(TVCatalog)
            Case ucCatalog_clsNodeKey.eDeviceType.Master
                vUIInfo.StoreExpantion(TVCatalog)
                Dim Imp As New ucCatalog_clsImport(Me)
                ExecuteImport = Imp.Import_IOLM(vMCtg_UI, vUIInfo)
                ReloadCatalog()
                vUIInfo.RestoreExpantion(TVCatalog)
        End Select
    End Function
    Private Sub TSM_Import_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_Import.Click
        RaiseEvent ImportRequired(ucCatalog_clsNodeKey.eDeviceType.Device)
    End Sub
    ''' <summary>
    ''' Raises the same request as TSM_Import_Click from a second menu item.
    ''' </summary>
    Private Sub TSM_Import1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_Import1.Click
        RaiseEvent ImportRequired(ucCatalog_clsNodeKey.eDeviceType.Device)
    End Sub
    Private Sub TSM_ImportIOLM_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_ImportIOLM.Click
        RaiseEvent ImportRequired(ucCatalog_clsNodeKey.eDeviceType.Master)
    End Sub
    Private Sub TSM_ImportIOLM1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_ImportIOLM1.Click
        RaiseEvent ImportRequired(ucCatalog_clsNodeKey.eDeviceType.Master)
    End Sub
#End Region

#Region "Mouse Expand"
    ''' <summary>
    ''' Expansion state is saved with the catalog UI info, so collapsing or expanding marks the
    ''' control as edited.
    ''' </summary>
    Private Sub TVCatalog_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVCatalog.AfterCollapse
        Edited = True
    End Sub
    Private Sub TVCatalog_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TVCatalog.AfterExpand
        Edited = True
    End Sub
#End Region

#Region "Save"
    ''' <summary>
    ''' Writes nothing when InitializeCatalog has not yet created vUIInfo.
    ''' </summary>
    Public Sub GetXMLFromCatalogUIInfo(ByRef XMLobj As XmlTextWriter)
        If Not IsNothing(vUIInfo) Then
            vUIInfo.GetXMLFromCatalogUIInfo(XMLobj, TVCatalog)
        End If
    End Sub

#End Region

#Region "Filter"

    Private Sub TSM_Filter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSM_Filter.Click
        Filter()
    End Sub

    Private Sub cmdFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFilter.Click
        Filter()
    End Sub

    ''' <summary>
    ''' The modal dialog changes the filter in vUIInfo, and the tree is rebuilt only after the
    ''' dialog closes, with the expansion stored first so it can be restored afterwards.
    ''' </summary>
    Private Sub Filter()
        vUIInfo.StoreExpantion(TVCatalog)
        With New frmCatalogFilter
            .Open(vUIInfo, vMCtg_UI, vDCtg_UI)
            .ShowDialog()
            .Dispose()
        End With
        ReloadCatalog()
        vUIInfo.RestoreExpantion(TVCatalog)

        If vUIInfo.IsDefault Then cmdFilter.Text = msg("MasterCatalogFilterApply", "Filter") Else cmdFilter.Text = msg("MasterCatalogFilterApplied", "Filter applied")
        PanelFilter.Visible = Not vUIInfo.IsDefault
    End Sub

#End Region

End Class
