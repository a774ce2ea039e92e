' Shows a project's IO-Link masters as a three-level tree of subnets, masters and ports, and turns
' user actions on that tree into calls to delegates supplied by the host. Each node name encodes
' its level by length: a 9-character subnet key such as SUB_EI000, a 14-character master key whose
' first 9 characters are its subnet key, and a 19-character port key built from the master key,
' "_P" and a three-digit port number. InitializeTopology must run first to hand over the project,
' catalogs, communication interfaces and callbacks; ShowTopology then rebuilds the whole tree from
' the project. Deletes, discovery results and catalog drag-and-drop all end in ChangeMaster or
' ChangeDevice, and left clicks on master or port nodes end in Selected. The only project member
' this class writes is the Changed flag, on a drop.
Imports IOLDT_C.modCommon
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_CI.CI
Imports IOLDT_CI.CI_LLI
Imports IOLDT_DC
Imports IOLDT_DC.DeviceCatalogBLInterface
Imports IOLDT_D.Device_Interface
Imports IOLDT_M
Imports IOLDT_M.Master_Interface
Imports IOLDT_MC
Imports IOLDT_MC.MasterCatalogBLInterface
Imports IOLDT_MC.clsMasterType
Imports IOLDT_DC.clsDeviceType
Imports IOLDT_P
Imports IOLDT_P.clsProject

''' <summary>
''' User control whose tree view mirrors the project; it depends on the host to apply changes and
''' then call ShowTopology again.
''' </summary>
Public Class ucTopology

#Region "Declarations"
    'TreeView
    Private Project As clsProject
    ''' <summary>
    ''' The three communication interfaces are held only so they can be passed to the master
    ''' discovery dialog.
    ''' </summary>
    Private LLI_UDP As IOLDT_CI.CI_LLI
    Private LLI_USB As IOLDT_CI.CI_LLI
    Private LLI_RSLinx As IOLDT_CI.CI_LLI
    ''' <summary>
    ''' The master catalog resolves dragged "M_" keys and discovered vendor/device IDs to master
    ''' types; the device catalog resolves dragged "D_" keys to device types.
    ''' </summary>
    Private MCtg_BL As MasterCatalogBLInterface
    Private DCtg_BL As DeviceCatalogBLInterface
    ''' <summary>
    ''' When True, the search button and the search and delete menu entries are hidden, and port
    ''' edits are allowed only on ports whose inspection level is NoCheck.
    ''' </summary>
    Private vFixedConfiguration As Boolean = False
    ''' <summary>
    ''' The host callback that adds or removes a master; the ctrl flag carries the Shift state from
    ''' a keyboard delete and is False from every other caller here.
    ''' </summary>
    Public Delegate Sub D_ChangeMaster(ByVal VendorID As String, ByVal DeviceID As String, ByVal NodeName As String, ByVal DF As IOLDT_CI.CI_LLI.clsMasterDiscoveryGet, ByVal ctrl As Boolean)
    Private vChangeMaster As D_ChangeMaster
    Public Delegate Sub D_ChangeDevice(ByVal CatalogKey As String, ByVal NodeName As String, ByVal ctrl As Boolean)
    Private vChangeDevice As D_ChangeDevice
    Public Delegate Sub D_Selected(ByVal ProjectKey As String)
    Private vSelected As D_Selected
    ''' <summary>
    ''' The node under the last right click, or Nothing after a right click on empty space or a
    ''' press of the search button; AssignMaster uses it as the target subnet.
    ''' </summary>
    Private TopoNodeAtMouseDown As TreeNode = Nothing
    ''' <summary>
    ''' LastTime, LastDestinationNode and Wait together time how long a drag hovers over one master
    ''' node; see TVTopology_DragOver.
    ''' </summary>
    Private LastTime As Date
    Private LastDestinationNode As String = ""
    Private Wait As Boolean = False
#End Region

#Region "Construktor"
    ''' <summary>
    ''' Control.Refresh only repaints here; the tree stays empty until InitializeTopology and
    ''' ShowTopology have run.
    ''' </summary>
    Public Sub New()
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Refresh()
    End Sub

    ''' <summary>
    ''' Stores everything later handlers rely on; calling any of them before this runs leaves
    ''' Project and the catalogs as Nothing.
    ''' </summary>
    Public Sub InitializeTopology(ByRef pProject As clsProject, _
                                  ByRef pChangeMaster As D_ChangeMaster, ByRef pChangeDevice As D_ChangeDevice, ByRef pSelected As D_Selected, _
                                  ByRef pLLI_UDP As IOLDT_CI.CI_LLI, ByRef pLLI_USB As IOLDT_CI.CI_LLI, ByRef pLLI_RSLinx As IOLDT_CI.CI_LLI, _
                                  ByRef pMCtg_BL As MasterCatalogBLInterface, ByRef pDCtg_BL As DeviceCatalogBLInterface, _
                                  ByVal pFixedConfiguration As Boolean)
        ' The image list has to be attached before nodes are added, because ShowTopology looks up
        ' image indexes by key in ImageListCNP.
        TVTopology.ImageList = ImageListCNP
        Project = pProject
        vChangeMaster = pChangeMaster
        vChangeDevice = pChangeDevice
        vSelected = pSelected
        LLI_UDP = pLLI_UDP
        LLI_USB = pLLI_USB
        LLI_RSLinx = pLLI_RSLinx
        MCtg_BL = pMCtg_BL
        DCtg_BL = pDCtg_BL
        vFixedConfiguration = pFixedConfiguration
        If pFixedConfiguration Then cmdSearchMaster.Visible = False Else cmdSearchMaster.Visible = True
        Texts.SetLanguageCMS(Me, Me.CMS)
    End Sub
#End Region

#Region "Event actions"
    ''' <summary>
    ''' Forwards to the host only if a callback was supplied; Delete passes empty vendor and device
    ''' IDs, while AssignMaster and TVTopology_DragDrop pass catalog IDs and a target node key.
    ''' </summary>
    Private Sub ChangeMaster(ByVal VendorID As String, ByVal DeviceID As String, ByVal NodeName As String, ByVal DF As IOLDT_CI.CI_LLI.clsMasterDiscoveryGet, ByVal ctrl As Boolean)
        If Not IsNothing(vChangeMaster) Then vChangeMaster.Invoke(VendorID, DeviceID, NodeName, DF, ctrl)
    End Sub

    ''' <summary>
    ''' An empty CatalogKey comes from Delete; a "D_" catalog key comes from a drop onto a port
    ''' node.
    ''' </summary>
    Private Sub ChangeDevice(ByVal CatalogKey As String, ByVal NodeName As String, ByVal ctrl As Boolean)
        If Not IsNothing(vChangeDevice) Then vChangeDevice.Invoke(CatalogKey, NodeName, ctrl)
    End Sub

    ''' <summary>
    ''' The node name is passed as the project key, so master and port node names double as keys in
    ''' the project; the wait cursor covers the host's handling time.
    ''' </summary>
    Private Sub Selected(ByVal ProjectKey As String)
        If Not IsNothing(vSelected) Then
            Me.Cursor = Cursors.WaitCursor
            vSelected.Invoke(ProjectKey)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    ''' <summary>
    ''' Lets the host move the tree's highlight to match a selection made elsewhere, using the same
    ''' key that Selected sends out.
    ''' </summary>
    Public Sub SelectionChanged(ByVal ProjectKey As String)
        SelectNode(TVTopology, TVTopology.Nodes, ProjectKey)
    End Sub
#End Region

#Region "Topology"
    ''' <summary>
    ''' When called from another thread, the call is marshalled to the UI thread and this instance
    ''' returns at once.
    ''' </summary>
    Private Delegate Sub dlg_ShowTopology()
    Public Sub ShowTopology()
        If TVTopology.InvokeRequired Then TVTopology.Invoke(New dlg_ShowTopology(AddressOf ShowTopology)) : Exit Sub
        ' The tree is rebuilt from scratch on every call, so any expansion the user made is
        ' replaced by ExpandAll below.
        TVTopology.Nodes.Clear()
        For MasterIndex As Integer = 0 To Project.GetNbOfMasters - 1
            'Masterimage
            Dim Master_Key As String = Project.GetMasterKey(MasterIndex)
            Dim Master As Master_Interface = Project.GetMaster(MasterIndex)
            Dim img As Integer
            'Add subnet if it doesn't exist
            If Mid(Master_Key, 1, 3) = "SUB" Then
                ' The first 9 characters of the master key are the subnet key, e.g. a master key
                ' of SUB_EI000xxxxx belongs to subnet node SUB_EI000.
                Dim SubKey As String = Mid(Master_Key, 1, 9)
                Dim SubExists As Boolean = False
                For Each node As TreeNode In TVTopology.Nodes
                    If node.Name = SubKey Then SubExists = True : Exit For
                Next
                ' The subnet's icon and caption both come from the master's fieldbus type; they
                ' are computed for every master but used for the subnet node only when it is first
                ' created.
                Dim Profile As IOLDT_C.modCommNetProfile.clsFBCommNetProfile = New IOLDT_C.modCommNetProfile.clsFBCommNetProfile(Master.MasterType.FieldbusInterface.type)
                img = ImageListCNP.Images.IndexOfKey(Profile.ImageName)
                If SubExists = False Then TVTopology.Nodes.Add(SubKey, Master.MasterType.FieldbusInterface.type.ToString, img, img)
                'Add Master Node in Subnet
                Dim IPAdress As String = Master.MasterInstanceData.IPAddress
                ' Without an IP address the caption falls back to the numeric value of the project
                ' ID from its 12th character onward, padded with spaces; Val yields a Double,
                ' which is why the implicit-conversion warning is switched off below.
                If IPAdress = "" Then IPAdress = " " & Val(Mid(Master.MasterInstanceData.ProjectId, 12)) & " "

#Disable Warning BC42016 ' Implizite Konvertierung von "Double" in "String".
                TVTopology.Nodes(SubKey).Nodes.Add(Master_Key, "(" & IPAdress & ") " & Master.MasterType.GetDeviceName, img, img)
#Enable Warning BC42016 ' Implizite Konvertierung von "Double" in "String".
                'Add Port Nodes
                For nPort As Integer = 0 To Master.GetNbOfPorts - 1
                    ' Right("000" & nPort, 3) pads the port number to three digits: port 5 gives
                    ' "0005" and then "005", port 12 gives "00012" and then "012", so the key is
                    ' always 19 characters long.
                    Dim Port_Key As String = Master_Key & "_P" & Microsoft.VisualBasic.Strings.Right("000" & nPort, 3)
                    'get devicename in "port identity"
                    Dim DeviceText As String = "[" & Master.IOL_Master_Port(nPort).PortName & "|" & Master.IOL_Master_Port(nPort).PinName & "] "
                    'enable/disable port for different modes
                    Select Case Master.IOL_Master_Port(nPort).PortMode
                        ' Only ports in one of these IO-Link modes get a node; every other mode
                        ' skips straight to the next port.
                        Case eConfiguredMode.IOLINK, eConfiguredMode.IOL_DS, eConfiguredMode.IOL_NO_DS, eConfiguredMode.IOL_AUTOSTART, eConfiguredMode.IOL_UNKNOWN

                        Case Else 'Command/Start/Pause/Resume/Manual/Restrictions/...
                            Continue For
                    End Select
                    Dim DeviceName As String = ""
                    ' A ConfiguredVendorID of 0 or less means no device is named, and the port
                    ' then shows as empty.
                    If Master.IOL_Master_Port(nPort).ConfiguredVendorID > 0 Then
                        ' With a selected variant the port's own device name is used; otherwise a
                        ' generic device built from the configured vendor, device, revision and
                        ' product IDs supplies the name.
                        If Master.IOL_Master_Port(nPort).SelectedVariantIndex > -1 Then
                            DeviceName = Master.IOL_Master_Port(nPort).DeviceName
                        Else
                            Dim Dev As New IOLDT_D.Device_Interface.clsGenericDevice
                            Dev.vendorId = Master.IOL_Master_Port(nPort).ConfiguredVendorID
                            Dev.deviceId = Master.IOL_Master_Port(nPort).ConfiguredDeviceID
                            Dev.revisionId = Master.IOL_Master_Port(nPort).ConfiguredRevisionID
                            Dev.productId = Master.IOL_Master_Port(nPort).ProductId
                            DeviceName = Dev.GetGenericName
                        End If
                    End If
                    'Add Port Node if empty ports should be shown or if port has a device
                    If CMS_ShowEmptyPorts.Checked Or DeviceName <> "" Then
                        If DeviceName <> "" Then
                            img = ImageListCNP.Images.IndexOfKey("IOLINK")
                        Else
                            img = ImageListCNP.Images.IndexOfKey("EMPTY")
                        End If
                        TVTopology.Nodes(SubKey).Nodes(Master_Key).Nodes.Add(Port_Key, DeviceText & DeviceName, img, img)
                    End If
                Next
            End If
        Next
        ' Sorting happens after every node is added, so nodes end up ordered by their text rather
        ' than by insertion order.
        TVTopology.ExpandAll()
        TVTopology.Sort()
    End Sub
#End Region

#Region " Drag and Drop "
    Private Sub CMS_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_Delete.Click
        If Not IsNothing(TopoNodeAtMouseDown) Then Delete(TopoNodeAtMouseDown.Name, False)
    End Sub

    Private Sub TVTopology_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TVTopology.KeyDown
        Dim KeyCode As System.Windows.Forms.Keys = e.KeyCode
        Dim Shift As Boolean = e.Shift
        Select Case KeyCode
            Case Keys.Delete
                If Not IsNothing(TVTopology.SelectedNode) Then Delete(TVTopology.SelectedNode.Name, Shift)
        End Select
    End Sub

    ''' <summary>
    ''' The name length decides what is removed: 9 removes every master in a subnet, 14 removes one
    ''' master, and 19 clears one port's device.
    ''' </summary>
    Private Sub Delete(ByVal nodename As String, ByVal ctrl As Boolean)
        If nodename.Length = 9 Then
            ' Each pass removes the subnet's first master, so the loop ends only when the callback
            ' has taken that master out of the tree or the subnet node itself has gone (the
            ' indexer then returns Nothing).
            While TVTopology.Nodes(nodename).Nodes.Count > 0
                ChangeMaster("", "", TVTopology.Nodes(nodename).Nodes(0).Name, Nothing, ctrl)
                If IsNothing(TVTopology.Nodes(nodename)) Then Exit While
            End While
        ElseIf nodename.Length = 14 Then
            ChangeMaster("", "", nodename, Nothing, ctrl)
        ElseIf nodename.Length = 19 Then
            ' The first 14 characters of a port key are its master key, and characters 17 to 19
            ' are the port number.
            Dim master As Master_Interface = Project.GetMaster(Mid(nodename, 1, 14))
            Dim port As Integer = Val(Mid(nodename, 17, 3))
            If Not IsNothing(master) Then
                ' The same rule is used for port drops in DragOver: the port may change when
                ' configuration is not fixed or the port is NoCheck, and also when bits 2 and 4 of
                ' MasterConfigState are clear or the port is NoCheck; e.g. a state of 4 gives 4
                ' And 6 = 4, which blocks every port except NoCheck ones.
                If (Not vFixedConfiguration Or master.IOL_Master_Port(port).InspectionLevel = eInspectionLevel.NoCheck) AndAlso ((master.MasterConfigState And 6) = 0 Or master.IOL_Master_Port(port).InspectionLevel = eInspectionLevel.NoCheck) Then
                    ChangeDevice("", nodename, ctrl)
                Else
                    MsgBox(msg("ConfigNotAllowed", "It's not allowed to change the configuration here"), MsgBoxStyle.Exclamation, cTitel)
                End If
            End If
        End If
    End Sub

    Private Sub CMS_SearchMasters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_SearchMasters.Click
        ' A right click on empty space leaves no remembered node, so discovery opens with profile
        ' 0 and each selected master is routed by its own fieldbus type.
        If IsNothing(TopoNodeAtMouseDown) Then
            Dim Next_MasterDiscoveryFrame As frmMasterDiscovery = New frmMasterDiscovery
            Next_MasterDiscoveryFrame.open(0, Nothing, LLI_UDP, LLI_USB, LLI_RSLinx, MCtg_BL)
            Next_MasterDiscoveryFrame.ShowDialog(Me)
            If Next_MasterDiscoveryFrame.SelectedMaster.Length > 0 Then
                For i As Integer = 0 To Next_MasterDiscoveryFrame.SelectedMaster.Length - 1
                    AssignMaster(Next_MasterDiscoveryFrame.SelectedMaster(i))
                Next
            End If

        Else
            ' Characters 5 and 6 of a subnet or master key hold the fieldbus abbreviation that
            ' picks the discovery profile; an unmatched abbreviation leaves Subnet at its default
            ' of 0.
            If TopoNodeAtMouseDown.Name.Length = 9 Then
                Dim Subnet As eFBCommNetProfile
                Select Case Mid(TopoNodeAtMouseDown.Name, 5, 2)
                    Case "EI" : Subnet = eFBCommNetProfile.ETHERNET_IP
                    Case "PN" : Subnet = eFBCommNetProfile.PROFINET
                    Case "US" : Subnet = eFBCommNetProfile.USB
                    Case "PB" : Subnet = eFBCommNetProfile.PROFIBUS
                    Case "IE" : Subnet = eFBCommNetProfile.INTERBUS_E
                    Case "EC" : Subnet = eFBCommNetProfile.ETHERCAT
                End Select
                Dim Next_MasterDiscoveryFrame As frmMasterDiscovery = New frmMasterDiscovery
                Next_MasterDiscoveryFrame.open(Subnet, Nothing, LLI_UDP, LLI_USB, LLI_RSLinx, MCtg_BL)
                Next_MasterDiscoveryFrame.ShowDialog(Me)
                If Next_MasterDiscoveryFrame.SelectedMaster.Length > 0 Then
                    For i As Integer = 0 To Next_MasterDiscoveryFrame.SelectedMaster.Length - 1
                        AssignMaster(Next_MasterDiscoveryFrame.SelectedMaster(i))
                    Next
                End If
            End If
            ' For a master node the same search runs, but AssignMaster then passes the master's
            ' 14-character key as the target. Port nodes (length 19) start no search.
            If TopoNodeAtMouseDown.Name.Length = 14 Then
                Dim Subnet As eFBCommNetProfile
                Select Case Mid(TopoNodeAtMouseDown.Name, 5, 2)
                    Case "EI" : Subnet = eFBCommNetProfile.ETHERNET_IP
                    Case "PN" : Subnet = eFBCommNetProfile.PROFINET
                    Case "US" : Subnet = eFBCommNetProfile.USB
                    Case "PB" : Subnet = eFBCommNetProfile.PROFIBUS
                    Case "IE" : Subnet = eFBCommNetProfile.INTERBUS_E
                    Case "EC" : Subnet = eFBCommNetProfile.ETHERCAT
                End Select
                Dim Next_MasterDiscoveryFrame As frmMasterDiscovery = New frmMasterDiscovery
                Next_MasterDiscoveryFrame.open(Subnet, Nothing, LLI_UDP, LLI_USB, LLI_RSLinx, MCtg_BL)
                Next_MasterDiscoveryFrame.ShowDialog(Me)
                If Next_MasterDiscoveryFrame.SelectedMaster.Length > 0 Then
                    For i As Integer = 0 To Next_MasterDiscoveryFrame.SelectedMaster.Length - 1
                        AssignMaster(Next_MasterDiscoveryFrame.SelectedMaster(i))
                    Next
                End If
            End If
        End If
    End Sub

    Private Sub AssignMaster(ByVal DF As IOLDT_CI.CI_LLI.clsMasterDiscoveryGet)
        Dim InfoMessage As String

        'Check , if master already assigned to topology
        Dim IsDuplicated As Boolean = False
        ' Masters are compared by UniqueDeviceIdentifier, so a master already in the project is
        ' rejected even if it is found again through another interface.
        For i As Integer = 0 To Project.GetNbOfMasters - 1
            If Project.GetMaster(i).MasterInstanceData.UniqueDeviceIdentifier = DF.UniqueDeviceIdentifier Then IsDuplicated = True : Exit For
        Next
        If IsDuplicated Then
            MsgBox(msg("AlreadyAssigned", "The IO-Link master is already assigned"), MsgBoxStyle.Exclamation, cTitel)
            Exit Sub
        End If

        ' The discovered vendor and device IDs are mapped to a catalog master type, whose
        ' identity, not the discovered one, is sent to the host.
        Dim M_Key As clsMasterType = MCtg_BL.GetMasterType(DF.VendorID, DF.DeviceID)
        Dim T_Key As String
        Dim Subnet As clsFBCommNetProfile
        ' TopoNodeAtMouseDown keeps the last right-clicked node; a search started from the button
        ' clears it first, so the master goes to the subnet of its own fieldbus.
        If IsNothing(TopoNodeAtMouseDown) Then
            Subnet = New clsFBCommNetProfile(M_Key.FieldbusInterface.type)
            ' The default subnet key is "SUB_" plus the two-letter abbreviation plus "000", giving
            ' 9 characters that match a subnet node name.
            T_Key = "SUB_" & Subnet.Abbr & "000"
        Else
            T_Key = TopoNodeAtMouseDown.Name
        End If
        InfoMessage = ""
        'Add master
        ChangeMaster(M_Key.DeviceIdentity.vendorId, M_Key.DeviceIdentity.deviceId, T_Key, DF, False)
    End Sub

    Private Sub TVTopology_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TVTopology.MouseDown
        ' Menu visibility is recomputed on every press, so entries left on by an earlier right
        ' click never leak into a later one.
        CMS_Delete.Visible = False
        CMS_SearchMasters.Visible = False
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim ClickPoint As Point = New Point(e.X, e.Y)
            Dim ClickedNode As TreeNode = (CType(sender, System.Windows.Forms.TreeView)).GetNodeAt(ClickPoint)
            If Not IsNothing(ClickedNode) Then
                TopoNodeAtMouseDown = ClickedNode
                If ClickedNode.Name.Length = 9 Then
                    ' Subnet nodes offer search and delete unless the configuration is fixed;
                    ' master nodes offer delete only.
                    CMS_SearchMasters.Visible = True And Not vFixedConfiguration
                    CMS_Delete.Visible = Not vFixedConfiguration
                    CMS2.Visible = Not vFixedConfiguration
                    CMS_ExpandAll.Visible = True
                    CMS_ShowEmptyPorts.Visible = True
                ElseIf ClickedNode.Name.Length = 14 Then
                    CMS_SearchMasters.Visible = False
                    CMS_Delete.Visible = Not vFixedConfiguration
                    CMS2.Visible = Not vFixedConfiguration
                    CMS_ExpandAll.Visible = False
                    CMS_ShowEmptyPorts.Visible = True
                ElseIf ClickedNode.Name.Length = 19 Then
                    CMS_SearchMasters.Visible = False
                    Dim mast As Master_Interface = Project.GetMaster(Mid(ClickedNode.Name, 1, 14))
                    Dim Index As Integer
                    Dim IsDevice As Boolean = False
                    If Not IsNothing(mast) Then
                        ' For a port, delete is offered only while the master is not connected and
                        ' the port holds a device object; while the master is connected IsDevice
                        ' stays False.
                        If Not mast.MCI.IOL_IsConnected() Then
                            Index = Val(Microsoft.VisualBasic.Strings.Right(ClickedNode.Name, 3))
                            If Not IsNothing(mast.IOL_Master_Port(Index).Device) Then IsDevice = True
                        End If
                        CMS_Delete.Visible = mast.MCI.IOL_IsConnected = False And IsDevice
                    End If
                    CMS2.Visible = CMS_Delete.Visible
                    CMS_ExpandAll.Visible = False
                    CMS_ShowEmptyPorts.Visible = True
                Else
                    CMS_SearchMasters.Visible = False
                    CMS_Delete.Visible = False
                    CMS2.Visible = False
                    CMS_ExpandAll.Visible = True
                    CMS_ShowEmptyPorts.Visible = True
                End If
                SelectNode(TVTopology, TVTopology.Nodes, ClickedNode.Name)
            Else
                ' Clearing TopoNodeAtMouseDown here makes a following search route masters to the
                ' default subnet of their fieldbus.
                CMS_SearchMasters.Visible = True And Not vFixedConfiguration
                CMS_Delete.Visible = False
                CMS_ExpandAll.Visible = True
                CMS_ShowEmptyPorts.Visible = True
                TopoNodeAtMouseDown = Nothing
            End If
            ' These two assignments run after every branch and override CMS2 as set above, so CMS2
            ' ends up following the search entry and CMS1 follows the delete entry.
            CMS2.Visible = CMS_SearchMasters.Visible
            CMS1.Visible = CMS_Delete.Visible
        End If
        If e.Button = Windows.Forms.MouseButtons.Left Then
            Dim ClickPoint As Point = New Point(e.X, e.Y)
            Dim ClickedNode As TreeNode = (CType(sender, System.Windows.Forms.TreeView)).GetNodeAt(ClickPoint)
            If Not IsNothing(ClickedNode) Then
                ' Left clicks report only master and port nodes to the host; subnet nodes have no
                ' project key.
                Select Case ClickedNode.Name.Length
                    Case 14, 19
                        Selected(ClickedNode.Name)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Depth-first search through every level; it returns True only when the match is in TNC
    ''' itself, while a match found deeper still sets SelectedNode but is not reported to the
    ''' caller.
    ''' </summary>
    Private Function SelectNode(ByRef TV As TreeView, ByRef TNC As TreeNodeCollection, ByVal Name As String) As Boolean
        Dim IsSelected As Boolean = False
        If TNC.Count > 0 Then
            For Each Node As TreeNode In TNC
                If Node.Name = Name Then TV.SelectedNode = Node : IsSelected = True : Exit For
                SelectNode(TV, Node.Nodes, Name)
            Next
        End If
        Return IsSelected
    End Function

    ''' <summary>
    ''' Sets the drop effect while something is dragged over the tree; because WinForms raises
    ''' DragDrop only when the last effect allowed it, the connectivity and permission checks made
    ''' here are what gate the drop.
    ''' </summary>
    Private Sub TVTopology_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TVTopology.DragOver
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode") Then
            Dim TN As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
            If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
                'Get the dragged node
                Dim ClickPoint As Point = New Point(e.X, e.Y)
                ClickPoint = (CType(sender, System.Windows.Forms.TreeView)).PointToClient(ClickPoint)
                Dim SelectNode As TreeNode = (CType(sender, System.Windows.Forms.TreeView)).GetNodeAt(ClickPoint)
                Dim MT_Copy As clsMasterType
                Dim MT As clsMasterType
                Dim M As Master_Interface
                Dim Port As Integer
                Dim DT As clsDeviceType
                ' A catalog master ("M_" key) dropped on empty space is allowed unless it talks to
                ' the tool over a serial link; the drop then goes to its default subnet.
                If IsNothing(SelectNode) And Mid(TN.Name, 1, 2) = "M_" Then
                    'drag and drop master in background
                    MT_Copy = MCtg_BL.GetMasterType(TN.Name)
                    If MT_Copy.FieldbusInterface.MasterToolCommunication.type <> eMasterToolCommunicationType.SERIAL Then
                        e.Effect = System.Windows.Forms.DragDropEffects.Copy
                    End If
                    Exit Sub
                ElseIf Not IsNothing(SelectNode) Then
                    'test if drag and drop into subnet
                    If SelectNode.Name.Length = 9 Then
                        If Mid(TN.Name, 1, 2) = "M_" Then
                            'if master drop into same subnet only
                            MT = MCtg_BL.GetMasterType(TN.Name)
                            If MT.FieldbusInterface.MasterToolCommunication.type <> eMasterToolCommunicationType.SERIAL Then
                                ' A master may be dropped only on the subnet whose abbreviation
                                ' pairs with its fieldbus type number; these six pairs must stay
                                ' the same as those in TVTopology_DragDrop.
                                If Mid(SelectNode.Name, 5, 2) = "EI" And MT.FieldbusInterface.type = 4 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                                If Mid(SelectNode.Name, 5, 2) = "PN" And MT.FieldbusInterface.type = 2 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                                If Mid(SelectNode.Name, 5, 2) = "IE" And MT.FieldbusInterface.type = 6 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                                If Mid(SelectNode.Name, 5, 2) = "PB" And MT.FieldbusInterface.type = 3 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                                If Mid(SelectNode.Name, 5, 2) = "US" And MT.FieldbusInterface.type = 1 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                                If Mid(SelectNode.Name, 5, 2) = "EC" And MT.FieldbusInterface.type = 5 Then
                                    e.Effect = System.Windows.Forms.DragDropEffects.Copy
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                    ' A catalog device ("D_" key) may be dropped on a port only when the master is
                    ' disconnected, the port passes the permission rule also used in Delete, and
                    ' the master type confirms that the port's physics suits the device's
                    ' communication profile.
                    If SelectNode.Name.Length = 19 And Mid(TN.Name, 1, 2) = "D_" Then
                        'test if drag and drop into port
                        M = Project.GetMaster(Mid(SelectNode.Name, 1, 14))
                        Port = Val(Mid(SelectNode.Name, 17, 3))
                        If Not M.MCI.IOL_IsConnected AndAlso (Not vFixedConfiguration Or M.IOL_Master_Port(Port).InspectionLevel = eInspectionLevel.NoCheck) _
                        AndAlso ((M.MasterConfigState And 6) = 0 Or M.IOL_Master_Port(Port).InspectionLevel = eInspectionLevel.NoCheck) Then

                            DT = DCtg_BL.DeviceType(TN.Name, True)
                            If M.MasterType.CheckConnectivity(M.IOL_Master_Port(Port).Physics, DT.IOLCommNetProfile) Then e.Effect = System.Windows.Forms.DragDropEffects.Copy : Exit Sub
                        End If
                        ' Any device drop on a port that fails these checks is refused here,
                        ' before the hover timing below is reached.
                        e.Effect = System.Windows.Forms.DragDropEffects.None
                        Exit Sub
                    End If
                    ' Hovering over one master node: the first event only records the node, the
                    ' second starts the clock and sets Wait, and later events compare against that
                    ' start; e.g. events at 0 s and 0.05 s, then one at 2.1 s (2.05 s elapsed,
                    ' over 2000 ms) triggers the port rebuild.
                    If SelectNode.Name.Length = 14 Then
                        If LastDestinationNode = SelectNode.Name Then
                            If Not Wait Then
                                LastTime = Now
                            Else
                                Dim ts As TimeSpan = Now - LastTime
                                If ts.TotalMilliseconds > 2000 Then
                                    If Not CMS_ShowEmptyPorts.Checked Then
                                        ' While empty ports are hidden, the master's port nodes
                                        ' are rebuilt to list every IO-Link port, including empty
                                        ' ones, and expanded, so a device can be dropped on a port
                                        ' that was not shown.
                                        SelectNode.Nodes.Clear()
                                        Dim PortMaster As Master_Interface = Project.GetMaster(SelectNode.Name)
                                        Dim Port_Key As String
                                        For nPort As Integer = 0 To PortMaster.GetNbOfPorts - 1
                                            Port_Key = SelectNode.Name & "_P" & Microsoft.VisualBasic.Strings.Right("000" & nPort, 3)
                                            Dim PortText As String = "[" & PortMaster.IOL_Master_Port(nPort).PortName & "|" & PortMaster.IOL_Master_Port(nPort).PinName & "] "
                                            'enable/disable port for different modes
                                            Select Case PortMaster.IOL_Master_Port(nPort).PortMode
                                                Case eConfiguredMode.IOLINK, eConfiguredMode.IOL_DS, eConfiguredMode.IOL_NO_DS, eConfiguredMode.IOL_AUTOSTART, eConfiguredMode.IOL_UNKNOWN

                                                Case Else 'Command/Start/Pause/Resume/Manual/Restrictions/...
                                                    Continue For
                                            End Select
                                            Dim PortName As String = ""
                                            If Not IsNothing(PortMaster.IOL_Master_Port(nPort).Device) Then PortName = PortMaster.IOL_Master_Port(nPort).DeviceName
                                            ' These rebuilt nodes get no image index, and their
                                            ' text shows a device name only when the port holds a
                                            ' device object.
                                            TVTopology.Nodes(Mid(SelectNode.Name, 1, 9)).Nodes(SelectNode.Name).Nodes.Add(Port_Key, PortText & PortName)
                                        Next
                                        SelectNode.Expand()
                                    End If
                                    ' Clearing the last node makes the next event over this master
                                    ' start the timing from the beginning.
                                    LastDestinationNode = ""
                                    Exit Sub
                                End If
                            End If
                            Wait = True
                        Else
                            Wait = False
                        End If
                    End If
                    ' Any other node resets the timer, because Wait is set False when a different
                    ' node was recorded last.
                    LastDestinationNode = SelectNode.Name
                Else
                    LastDestinationNode = ""
                End If
            End If
        End If
        ' Every case that has not already left the method with Copy or None refuses the drop.
        e.Effect = System.Windows.Forms.DragDropEffects.None
    End Sub

    Private Sub TVTopology_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles TVTopology.DragDrop
        Dim destinationNode As TreeNode
        'Get the dragged node
        Dim TN As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
        If e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False) Then
            ' The project is flagged as changed as soon as tree-node data arrives, before it is
            ' known whether the drop leads to any callback.
            Project.Changed = True
            Dim ClickPoint As Point = New Point(e.X, e.Y)
            ClickPoint = (CType(sender, System.Windows.Forms.TreeView)).PointToClient(ClickPoint)
            'Get the destination node
            destinationNode = CType(sender, System.Windows.Forms.TreeView).GetNodeAt(ClickPoint)
            Dim Allowed As Boolean = False
            Dim MT As clsMasterType
            If Not IsNothing(destinationNode) Then
                If destinationNode.Name.Length = 9 Then
                    If Mid(TN.Name, 1, 2) = "M_" Then
                        MT = MCtg_BL.GetMasterType(TN.Name)
                        ' These six pairs are the same as in TVTopology_DragOver; a master dropped
                        ' on a subnet with a different abbreviation leaves Allowed False and
                        ' nothing happens.
                        If Mid(destinationNode.Name, 5, 2) = "EI" And MT.FieldbusInterface.type = 4 Then Allowed = True
                        If Mid(destinationNode.Name, 5, 2) = "PN" And MT.FieldbusInterface.type = 2 Then Allowed = True
                        If Mid(destinationNode.Name, 5, 2) = "IE" And MT.FieldbusInterface.type = 6 Then Allowed = True
                        If Mid(destinationNode.Name, 5, 2) = "PB" And MT.FieldbusInterface.type = 3 Then Allowed = True
                        If Mid(destinationNode.Name, 5, 2) = "US" And MT.FieldbusInterface.type = 1 Then Allowed = True
                        If Mid(destinationNode.Name, 5, 2) = "EC" And MT.FieldbusInterface.type = 5 Then Allowed = True
                    End If
                End If
                If destinationNode.Name.Length = 19 Then
                    If Mid(TN.Name, 1, 2) = "D_" Then
                        'Drop Device to another positon
                        Cursor = Cursors.WaitCursor
                        ' Moving a catalog device onto a port hands its catalog key and the port
                        ' key to the host; the permission and connectivity checks were already
                        ' made in DragOver.
                        ChangeDevice(TN.Name, destinationNode.Name, False)
                        Cursor = Cursors.Default
                        Exit Sub
                    End If
                End If
            Else 'Background
                ' A master dropped on empty space is accepted here without the serial check,
                ' because DragOver already refused serial masters in that case.
                If Mid(TN.Name, 1, 2) = "M_" Then
                    Allowed = True
                End If
            End If
            If Allowed Then
                Dim Master_Key As String = TN.Name
                If Mid(TN.Name, 1, 2) = "M_" Then
                    MT = MCtg_BL.GetMasterType(Master_Key)
                    Dim T_Key As String
                    If IsNothing(destinationNode) Then
                        Dim Subnetprofile As New clsFBCommNetProfile(MT.FieldbusInterface.type)
                        ' As in AssignMaster, a drop on empty space targets "SUB_" plus the
                        ' fieldbus abbreviation plus "000".
                        T_Key = "SUB_" & Subnetprofile.Abbr & "000"
                    Else
                        T_Key = destinationNode.Name
                    End If
                    ' Catalog drops carry no discovery data, so DF is Nothing, unlike masters
                    ' added through the discovery dialog.
                    ChangeMaster(MT.DeviceIdentity.vendorId, MT.DeviceIdentity.deviceId, T_Key, Nothing, False)
                End If
            End If
        End If
    End Sub
#End Region

#Region "Context menu actions"
    Private Sub CMS_ExpandAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_ExpandAll.Click
        TVTopology.ExpandAll()
    End Sub

    Private Sub CMS_ShowEmptyPorts_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_ShowEmptyPorts.Click
        ' The checked state is flipped here and ShowTopology reads it, so the whole tree is
        ' rebuilt with or without empty ports.
        CMS_ShowEmptyPorts.Checked = Not CMS_ShowEmptyPorts.Checked
        ShowTopology()
    End Sub
#End Region

#Region " Search Master buttons "
    Private Sub cmdSearchMaster_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchMaster.Click
        TopoNodeAtMouseDown = Nothing
        Dim Next_MasterDiscoveryFrame As frmMasterDiscovery = New frmMasterDiscovery
        ' Profile 0 is the same value the context menu passes when nothing is right-clicked, so a
        ' search from the button and one from empty space open discovery the same way.
        Next_MasterDiscoveryFrame.open(0, Nothing, LLI_UDP, LLI_USB, LLI_RSLinx, MCtg_BL)
        Next_MasterDiscoveryFrame.ShowDialog(Me)
        If Next_MasterDiscoveryFrame.SelectedMaster.Length > 0 Then
            For i As Integer = 0 To Next_MasterDiscoveryFrame.SelectedMaster.Length - 1
                ' Each selected master is checked for duplicates and passed to the host in turn; a
                ' duplicate shows its message box and does not stop the rest.
                AssignMaster(Next_MasterDiscoveryFrame.SelectedMaster(i))
            Next
        End If
    End Sub
#End Region

End Class
