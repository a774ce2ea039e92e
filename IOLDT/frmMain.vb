Imports IOLDT_C
Imports IOLDT_C.modCommon
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_GUI
Imports IOLDT_M
Imports IOLDT_MC
Imports IOLDT_P

'---------------------------------------------------------------------------------------------------------------
' Hauptfenster: Katalog (links), Topologie (darunter) und die Ansichten von Master und Gerät (rechts).
' Hier entstehen die Kataloge, das Projekt und die Treiber (stubs/IOLDT_SIM anstelle der Hardware-Treiber).
'---------------------------------------------------------------------------------------------------------------
Public Class frmMain
    ''' <summary>
    ''' Ini, the two catalogs and the project are built once in frmMain_Load and shared by the
    ''' catalog, topology and views; the load order there matters because the project needs both
    ''' catalogs.
    ''' </summary>
    Private Ini As clsIni
    Private DCtg As clsDeviceCatalog
    Private MCtg As clsMasterCatalog
    Private Project As clsProject
    ''' <summary>
    ''' The two simulated link instances are handed to the topology and picked per master in
    ''' ChangeMaster: LLI_USB for master types whose fieldbus profile is USB, LLI_UDP for all
    ''' others.
    ''' </summary>
    Private LLI_UDP As CI_LLI = New IOLDT_SIM.clsSimLLI(False)
    Private LLI_USB As CI_LLI = New IOLDT_SIM.clsSimLLI(True)
    Private UserRole As Device_Interface.eUserRole = Device_Interface.eUserRole.Specialist
    ''' <summary>
    ''' Kept as the enum's name, so RoleOrLanguage_Changed can compare it with the combo box text
    ''' and re-translate only on a real change.
    ''' </summary>
    Private Language As String = Texts.Language.ToString
    Private MasterView As ucMaster = Nothing
    Private DeviceView As ucDevice = Nothing
    ''' <summary>
    ''' The device shown in DeviceView, or Nothing; CloseDevice clears it together with the view,
    ''' and ChangeDevice and Device_GUI_Close compare against it by reference.
    ''' </summary>
    Private ViewedDevice As Device_Interface = Nothing

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Me.Text = cTitel
        My.Computer.FileSystem.CreateDirectory(PathUserData)
        Ini = New clsIni(PathUserData & "\" & clsIni.FileName)
        DCtg = New clsDeviceCatalog
        MCtg = New clsMasterCatalog
        Project = New clsProject(DCtg, MCtg)
        UcCatalog1.InitializeCatalog(MCtg, DCtg, Ini.XML, Ini)
        ' Write_Ini calls this writer, so the catalog's UI state is saved in the same ini file
        ' when the window closes.
        Ini.CatalogUIInfoWriter = Sub(W) UcCatalog1.GetXMLFromCatalogUIInfo(W)
        UcTopology1.InitializeTopology(Project, AddressOf ChangeMaster, AddressOf ChangeDevice, AddressOf Selected, LLI_UDP, LLI_USB, Nothing, MCtg, DCtg, False)
        UcTopology1.ShowTopology()
        Texts.SetLanguage(Me)
        cbUserRole.Items.AddRange([Enum].GetNames(GetType(Device_Interface.eUserRole)))
        cbUserRole.SelectedItem = UserRole.ToString
        ' the texts file holds the languages en to es
        cbLanguage.Items.AddRange([Enum].GetValues(GetType(clsText.e_Language)).Cast(Of clsText.e_Language).Where(Function(l) l <= clsText.e_Language.es).Select(Function(l) l.ToString).ToArray)
        cbLanguage.SelectedItem = Language
    End Sub

    ''' <summary>
    ''' The user role and the language chosen in the menu: the main window's texts, the master view and
    ''' the open device view follow them; the device view is opened anew, so that its menus are those of
    ''' the role.
    ''' </summary>
    Private Sub RoleOrLanguage_Changed(ByVal sender As Object, ByVal e As EventArgs) Handles cbUserRole.SelectedIndexChanged, cbLanguage.SelectedIndexChanged
        ' Both combo boxes share this handler, so it waits until each has a selection.
        If cbUserRole.SelectedIndex < 0 Or cbLanguage.SelectedIndex < 0 Then Return
        UserRole = [Enum].Parse(GetType(Device_Interface.eUserRole), cbUserRole.Text)
        If Language <> cbLanguage.Text Then
            Texts.Language = [Enum].Parse(GetType(clsText.e_Language), cbLanguage.Text)
            Language = Texts.Language.ToString
            Texts.SetLanguage(Me)
        End If
        ' The master view is reopened in place; the device view is rebuilt below so its menus
        ' match the role.
        If Not IsNothing(MasterView) Then MasterView.reOpen(Language, UserRole)
        If Not IsNothing(DeviceView) Then
            DeviceView.ChangeLanguageOrUserRole(Language, Language, UserRole)
            ' Device_GUI_Open takes its argument ByRef and first calls CloseDevice, which sets
            ' ViewedDevice to Nothing; passing the field itself would leave D as Nothing when the
            ' view opens, so a local copy is passed.
            Dim D As Device_Interface = ViewedDevice
            Device_GUI_Open(D, UserRole)
        End If
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' A connected master is taken offline before the ini is written and the window goes away.
        If Not IsNothing(MasterView) AndAlso MasterView.IOLM.MCI.IOL_IsConnected Then MasterView.GoOffline()
        Ini.Write_Ini()
    End Sub

    ' Mono leaves the window behind a modal dialog disabled when the dialog ends by Hide instead of
    ' Close; once no modal dialog in front of it is shown any more, that window (the main window or
    ' the dialog that opened the hidden one) is enabled again.
    Private Sub frmMain_EnabledChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.EnabledChanged
        ' Only disabling starts the watch; ModalWatch_Tick stops it again once the window is
        ' enabled.
        If Not Me.Enabled Then ModalWatch.Start()
    End Sub

    Private Sub ModalWatch_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles ModalWatch.Tick
        ' OpenForms lists forms in the order they were opened, so the last entry is the newest
        ' dialog.
        Dim Dialogs = Application.OpenForms.Cast(Of Form).Where(Function(f) f.Visible AndAlso f.Modal).ToList
        ' An enabled visible modal dialog is still in use; nothing is changed until it is gone.
        If Dialogs.Any(Function(f) f.Enabled) Then Return
        ' Example: two dialogs open, the newer one ended by Hide and so no longer visible, the
        ' older one left disabled; the list holds only the older, disabled one, so it is enabled
        ' and the timer keeps running.
        If Dialogs.Count > 0 Then Dialogs.Last.Enabled = True : Return
        ModalWatch.Stop()
        Me.Enabled = True
    End Sub

    ' Mono's DataGridView does not open a column's context menu on a right click; the views' grids
    ' get it here.
    Private Sub AddColumnMenus(ByVal Parent As Control)
        ' Mono.Runtime is a type only the Mono runtime has, so under .NET this returns without
        ' adding handlers.
        If IsNothing(Type.GetType("Mono.Runtime")) Then Return
        For Each G As DataGridView In FindGrids(Parent)
            AddHandler G.CellMouseClick, Sub(sender As Object, e As DataGridViewCellMouseEventArgs)
                                             ' Clicks on header cells (index -1) and with other
                                             ' buttons are ignored.
                                             If e.Button <> MouseButtons.Right Or e.ColumnIndex < 0 Or e.RowIndex < 0 Then Return
                                             Dim Menu As ContextMenuStrip = G.Columns(e.ColumnIndex).ContextMenuStrip
                                             If Not IsNothing(Menu) AndAlso Menu.Enabled Then Menu.Show(G, G.PointToClient(Control.MousePosition))
                                         End Sub
        Next
    End Sub

    Private Function FindGrids(ByVal Parent As Control) As IEnumerable(Of DataGridView)
        ' The search does not descend into a grid, only into other containers.
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) If(TypeOf c Is DataGridView, {CType(c, DataGridView)}, FindGrids(c)))
    End Function

#Region "Katalog"
    Private Sub UcCatalog1_ImportRequired(ByVal DevType As ucCatalog_clsNodeKey.eDeviceType) Handles UcCatalog1.ImportRequired
        UcCatalog1.ExecuteImport(DevType)
    End Sub

    Private Sub UcCatalog1_DeleteRequired() Handles UcCatalog1.DeleteRequired
        UcCatalog1.ExecuteDelete(Project)
    End Sub
#End Region

#Region "Topologie"
    ''' <summary>
    ''' A new project master of the type VendorID/DeviceID in the subnet of NodeName (with the data of a
    ''' discovered master DF), or, for VendorID "", the removal of master NodeName.
    ''' </summary>
    Private Sub ChangeMaster(ByVal VendorID As String, ByVal DeviceID As String, ByVal NodeName As String, ByVal DF As CI_LLI.clsMasterDiscoveryGet, ByVal ctrl As Boolean)
        If VendorID = "" Then
            ' Views showing the master to be removed are closed first, so they do not keep a
            ' removed master.
            If Not IsNothing(MasterView) AndAlso MasterView.IOLM Is Project.GetMaster(NodeName) Then CloseViews()
            Project.RemoveMaster(NodeName)
            UcTopology1.ShowTopology()
            Return
        End If
        ' VendorID and DeviceID must be decimal numbers as strings; a type missing from the
        ' catalog leaves the project unchanged.
        Dim MT As clsMasterType = MCtg.GetMasterType(CInt(VendorID), CInt(DeviceID))
        If IsNothing(MT) Then Return
        Dim LLI As CI_LLI = If(MT.FieldbusInterface.type = modCommNetProfile.eFBCommNetProfile.USB, LLI_USB, LLI_UDP)
        Dim M As New clsMaster(MT, New IOLDT_SIM.clsSimCI, LLI)
        If Not IsNothing(DF) Then
            With M.MasterInstanceData
                .IPAddress = DF.IPAddress
                .SubnetMask = DF.SubnetMask
                .MACAddress = DF.MACAddress
                .NameOfStation = DF.NameOfStation
                .UniqueDeviceIdentifier = DF.UniqueDeviceIdentifier
                .SerialNumber = DF.SerialNumber
                .RevisionFirmware = DF.Version
                .RevisionIOLStack = DF.IOStackRevision
                ' The discovered IP address also serves as the master's communication reference.
                .CommRef = DF.IPAddress
            End With
        End If
        ' The first nine characters of NodeName are passed as the subnet; the returned key is then
        ' highlighted in the topology and opened through Selected.
        Dim Key As String = Project.AddMaster(Mid(NodeName, 1, 9), M)
        UcTopology1.ShowTopology()
        UcTopology1.SelectionChanged(Key)
        Selected(Key)
    End Sub

    ''' <summary>
    ''' Puts the device type CatalogKey ("D_n_v") on port NodeName, or removes the port's device for "".
    ''' </summary>
    Private Sub ChangeDevice(ByVal CatalogKey As String, ByVal NodeName As String, ByVal ctrl As Boolean)
        ' The first 14 characters of the port's node name are its master's key, and characters 17
        ' to 19 hold the port number, e.g. "002" gives port 2 through Val.
        Dim M As Master_Interface = Project.GetMaster(Mid(NodeName, 1, 14))
        If IsNothing(M) Then Return
        Dim P As Master_Interface.clsIOL_Master_Port = M.IOL_Master_Port(CInt(Val(Mid(NodeName, 17, 3))))
        ' A device on view is closed before it is detached, so the view never outlives its port.
        If Not IsNothing(P.Device) AndAlso P.Device Is ViewedDevice Then CloseDevice(P.Device)
        ' The port is emptied before a new device type is set, so removal and replacement both
        ' start from the same cleared configuration.
        P.Device = Nothing
        P.ConfiguredVendorID = 0
        P.ConfiguredDeviceID = 0
        P.ConfiguredSerialNumber = ""
        P.ProductId = ""
        P.DSdata = ""
        If CatalogKey <> "" Then
            Dim DT As clsDeviceType = DCtg.DeviceType(CatalogKey, False)
            If IsNothing(DT) Then Return
            P.SelectedVariantIndex = New ucCatalog_clsNodeKey().GetCodesFromNode(CatalogKey).VariantIndex
            Dim MyMaster As New Device_Interface.clsMyMaster(M.MasterInstanceData.ProjectId, M.MasterInstanceData.CommRef, M.MasterType.GetDeviceName, P.PortName, P.PinName, P.id)
            ' The device communicates through a clsDeviceCom bound to this port, the master's MCI
            ' and its communication reference; Device_GUI_Open subscribes to that object's
            ' StateChanged.
            P.Device = New clsDevice(DT, Nothing, P.SelectedVariantIndex, New clsDeviceCom(P, M.MCI, M.MasterInstanceData.CommRef, P.id), UserRole, Language, MyMaster,
                                     DCtg.StdEventCollection, DCtg.StdErrorCollection)
            P.ConfiguredVendorID = DT.ProfileBody.DeviceIdentity.vendorId
            P.ConfiguredDeviceID = DT.ProfileBody.DeviceIdentity.deviceId
            P.ConfiguredRevisionID = DT.IOLCommNetProfile.IOLRevision
            P.ProductId = DT.ProfileBody.DeviceIdentity.DeviceVariantCollection(P.SelectedVariantIndex).productId
        End If
        Project.Changed = True
        UcTopology1.ShowTopology()
        Selected(Mid(NodeName, 1, 14))
    End Sub

    ''' <summary>
    ''' A master (14-character key) or port (19) was selected: its master view opens, for a port with a
    ''' device also the device view.
    ''' </summary>
    Private Sub Selected(ByVal ProjectKey As String)
        Dim M As Master_Interface = Project.GetMaster(Mid(ProjectKey, 1, 14))
        If IsNothing(M) Then Return
        ' The master view is rebuilt only when another master is selected; for the same master it
        ' is just reopened with the current language and role.
        If IsNothing(MasterView) OrElse Not MasterView.IOLM Is M Then
            CloseViews()
            MasterView = New ucMaster With {.Dock = DockStyle.Fill}
            TPMaster.Controls.Add(MasterView)
            AddColumnMenus(MasterView)
            MasterView.Open(M, MCtg, DCtg, AddressOf Device_GUI_Open, AddressOf Device_GUI_Show, AddressOf Device_GUI_Close, AddressOf GUI_Changed,
                            AddressOf ImportIODD, False, UserRole, Language, Language, Project)
        Else
            MasterView.reOpen(Language, UserRole)
        End If
        TC.SelectedTab = TPMaster
        ' A 19-character key is a port key; a 14-character one selects only the master.
        If ProjectKey.Length = 19 Then
            Dim D As Device_Interface = M.IOL_Master_Port(CInt(Val(Mid(ProjectKey, 17, 3)))).Device
            If Not IsNothing(D) Then Device_GUI_Open(D, UserRole) : Device_GUI_Show()
        End If
    End Sub

    Private Sub CloseViews()
        If Not IsNothing(ViewedDevice) Then CloseDevice(ViewedDevice)
        If Not IsNothing(MasterView) Then
            ' The master goes offline before its view is removed and disposed.
            If MasterView.IOLM.MCI.IOL_IsConnected Then MasterView.GoOffline()
            TPMaster.Controls.Remove(MasterView)
            MasterView.Dispose()
            MasterView = Nothing
        End If
    End Sub
#End Region

#Region "Geräteansicht"
    Private Sub Device_GUI_Open(ByRef D As Device_Interface, ByVal Role As Device_Interface.eUserRole)
        If Not IsNothing(ViewedDevice) Then CloseDevice(ViewedDevice)
        DeviceView = New ucDevice With {.Dock = DockStyle.Fill}
        TPDevice.Controls.Add(DeviceView)
        ViewedDevice = D
        DeviceView.open(D, Role, Language, Language, AddressOf GUI_Changed)
        ' The current state is pushed at once, so the view is right before the first StateChanged
        ' event arrives.
        If Not IsNothing(D.DCI) Then DeviceCommStateChanged(D.DCI.IOL_GetCommState())
        ' CloseDevice removes this handler again, so each open and close of the view stays paired.
        If TypeOf D.DCI Is clsDeviceCom Then AddHandler CType(D.DCI, clsDeviceCom).StateChanged, AddressOf DeviceCommStateChanged
        TPDevice.Text = D.VariantName
    End Sub

    Private Sub Device_GUI_Show()
        If Not IsNothing(DeviceView) Then TC.SelectedTab = TPDevice
    End Sub

    Private Sub Device_GUI_Close(ByRef D As Device_Interface)
        If Not IsNothing(D) AndAlso D Is ViewedDevice Then CloseDevice(D)
    End Sub

    ''' <summary>
    ''' The port of the viewed device changed its state (on the driver's thread): the device view
    ''' hears it and marks a wrong device.
    ''' </summary>
    Private Sub DeviceCommStateChanged(ByVal CommState As CI.eDeviceConnected)
        ' BeginInvoke queues the call on the UI thread without waiting; by the time it runs the
        ' view may already be closed, hence the check that follows.
        If InvokeRequired Then BeginInvoke(New Action(Of CI.eDeviceConnected)(AddressOf DeviceCommStateChanged), CommState) : Return
        If IsNothing(DeviceView) Then Return
        DeviceView.CommStateChanged(CommState)
        DeviceView.SetWrongDevice(CommState = CI.eDeviceConnected.ConnectedWrongDevice)
    End Sub

    Private Sub CloseDevice(ByVal D As Device_Interface)
        If IsNothing(DeviceView) Then Return
        If TypeOf D.DCI Is clsDeviceCom Then RemoveHandler CType(D.DCI, clsDeviceCom).StateChanged, AddressOf DeviceCommStateChanged
        ' The view's collapse states are kept on the device before the view is disposed.
        D.MenuCollapseStates = DeviceView.GetMenuCollapseStates()
        DeviceView.Deactivate()
        TPDevice.Controls.Remove(DeviceView)
        DeviceView.Dispose()
        DeviceView = Nothing
        ViewedDevice = Nothing
        TPDevice.Text = ""
    End Sub

    Private Sub GUI_Changed()
        ' Any change made in a view marks the project as changed and redraws the topology.
        Project.Changed = True
        UcTopology1.ShowTopology()
    End Sub

    Private Sub ImportIODD(ByVal VendorID As Integer, ByVal DeviceID As Integer, ByVal RevisionID As IOLDT_IODI.iIODI.eIOLRevision)
        ' The device IODD is imported for exactly these vendor, device and revision IDs.
        UcCatalog1.ExecuteImport(ucCatalog_clsNodeKey.eDeviceType.Device, VendorID, DeviceID, RevisionID)
    End Sub
#End Region
End Class
