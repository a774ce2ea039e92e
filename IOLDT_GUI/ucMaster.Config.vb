' Keeps the IO-Link master's port grid and master details panel in step with the master's
' configuration and runtime state. InitConfig rebuilds one grid row per port, where row i maps to
' IOL_Master_Port_byRow(i) and that port's id indexes IOL_Master_Port and the process-data arrays.
' The SIO tick callbacks and DS_State can arrive off the UI thread and re-invoke themselves on it
' before touching controls. The two tick callbacks share the TimerSIOSema counter, which decides
' when TimerSIO is switched back on. Device events go through IOL_EventHandler, which updates the
' port's connection or data-storage state and then queues the event on the port's device.
Imports IOLDT_CI
Imports IOLDT_C

Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl


#Region "Timer SIO"

    ''' <summary>
    ''' Paints the input LED column (p_Inp) from process data for every port in an SIO mode.
    ''' ProcessData is indexed by port id, not by grid row.
    ''' </summary>
    Private Sub TimerSIO_Tick1(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
        Dim PortIndex As Integer
        Dim PDIndex As Integer

        ' When called from a non-UI thread, the same method runs again on the grid's thread
        ' through Invoke, and this call returns without touching anything.
        If DGV_Ports.InvokeRequired Then
            DGV_Ports.Invoke(New dlg_TimerSIO_Tick1(AddressOf TimerSIO_Tick1), ProcessData, err)
            Return
        End If

        ' Any runtime error in the loop, such as a port id beyond ProcessData, jumps to SIO_ERR so
        ' the semaphore is still decremented.
        On Error GoTo SIO_ERR

        ' Only a successful, non-empty reply repaints LEDs; a failed reply still falls through to
        ' the semaphore handling below.
        If err = CI.eError.NO_ERROR AndAlso Not IsNothing(ProcessData) AndAlso ProcessData.Length > 0 Then

            For PortIndex = 0 To IOLM.GetNbOfPorts - 1
                ' Only the four SIO modes listed here get input LEDs; every other mode skips to
                ' the next row.
                Select Case IOLM.IOL_Master_Port_byRow(PortIndex).PortMode
                    Case CI.eConfiguredMode.SIO_INPUT_Q, _
                         CI.eConfiguredMode.SIO_INOUT, _
                         CI.eConfiguredMode.SIO_OUTPUT, _
                         CI.eConfiguredMode.SIO_INPUT
                    Case Else
                        Continue For
                End Select
                ' The inner loop does work only on its last pass, where PDIndex equals the port
                ' id, so only ProcessData(id) is read; for id 3, passes 0 to 2 do nothing and pass
                ' 3 reads element 3.
                For PDIndex = 0 To IOLM.IOL_Master_Port_byRow(PortIndex).id
                    If PDIndex = IOLM.IOL_Master_Port_byRow(PortIndex).id Then
                        ' The first data byte decides the LED: any non-zero value shows yellow and
                        ' zero shows off.
                        If ProcessData(PDIndex).data(0) > 0 Then
                            DGV_Ports.Rows(PortIndex).Cells("p_Inp").Value = My.Resources.SIO_LED_Yellow
                        Else
                            DGV_Ports.Rows(PortIndex).Cells("p_Inp").Value = My.Resources.SIO_LED_Off
                        End If
                    End If
                Next PDIndex
            Next PortIndex

        End If

        ' TimerSIO is enabled again only when this shared counter reaches exactly zero. If it was
        ' 2, this call leaves 1 and the timer state is unchanged, and the next completing callback
        ' brings it to 0 and enables it.
        TimerSIOSema = TimerSIOSema - 1
        If TimerSIOSema = 0 Then TimerSIO.Enabled = True
        Exit Sub

' Error path: same counter handling as the normal exit, so a failed tick does not leave the timer
' state stuck.
SIO_ERR:
        TimerSIOSema = TimerSIOSema - 1
        If TimerSIOSema = 0 Then TimerSIO.Enabled = True

    End Sub


    ''' <summary>
    ''' Mirrors the output state of SIO output ports into the p_Out column and into the port
    ''' object's ValueSIOOut flag.
    ''' </summary>
    Private Sub TimerSIO_Tick2(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
        Dim Port As Integer
        Dim Set_Reset As Boolean

        If DGV_Ports.InvokeRequired Then
            DGV_Ports.Invoke(New dlg_TimerSIO_Tick2(AddressOf TimerSIO_Tick2), ProcessData, err)
            Return
        End If

        On Error GoTo SIO_ERR
        ' Unlike Tick1, only the error code is checked before ProcessData is indexed.
        If err = CI.eError.NO_ERROR Then

            For i As Integer = 0 To IOLM.GetNbOfPorts - 1
                Select Case IOLM.IOL_Master_Port_byRow(i).PortMode
                    ' Only SIO_INOUT and SIO_OUTPUT ports have an output column to update.
                    Case CI.eConfiguredMode.SIO_INOUT, _
                         CI.eConfiguredMode.SIO_OUTPUT
                    Case Else
                        Continue For
                End Select
                ' The row's port id selects both the process-data element and the IOL_Master_Port
                ' entry written below.
                Port = IOLM.IOL_Master_Port_byRow(i).id
                ' A non-zero first byte means the output is set; for data(0) = 1, Set_Reset is
                ' True and the On image is shown.
                Set_Reset = ProcessData(Port).data(0) > 0

                If Set_Reset Then
                    DGV_Ports.Rows(i).Cells("p_Out").Value = My.Resources.SIO_Out_On
                Else
                    DGV_Ports.Rows(i).Cells("p_Out").Value = My.Resources.SIO_Out_Off
                End If

                ' The port object is addressed by id, while the grid row was addressed by loop
                ' index i.
                IOLM.IOL_Master_Port(Port).ValueSIOOut = Set_Reset
            Next
        End If

        TimerSIOSema = TimerSIOSema - 1
        If TimerSIOSema = 0 Then TimerSIO.Enabled = True
        Exit Sub

SIO_ERR:
        TimerSIOSema = TimerSIOSema - 1
        If TimerSIOSema = 0 Then TimerSIO.Enabled = True
    End Sub
#End Region

#Region "Event handling"
    ''' <summary>
    ''' Central handler for events reported for a port. The event code picks a connection or
    ''' data-storage reaction, and afterwards the event is queued on the port's device whenever a
    ''' device object exists.
    ''' </summary>
    Private Sub IOL_EventHandler(ByVal Port As UInt32, ByRef evt As CI.clsEvent)

        Select Case evt.EventCode

            ' Code &H10 is handled only when it matches CheckEvent's criteria exactly. The mode
            ' must be ERROR_APPEARS or ERROR_DISAPPEARS, the event must be locally generated, and
            ' the type is not compared because Unknown is passed.
            Case &H10
                ' Device offline
                If Not IsNothing(IOLM.IOL_Master_Port(Port).Device) AndAlso _
                    CheckEvent(evt, 0, CI.eEventMode.ERROR_APPEARS, CI.eEventType.Unknown, True, &H10) Then

                    ' Connection state is set on the port first and then pushed to the device's
                    ' DCI, so both agree.
                    IOLM.IOL_Master_Port(Port).DeviceConnected = CI.eDeviceConnected.NotConnected
                    IOLM.IOL_Master_Port(Port).Device.DCI.CommStateChanged(CI.eDeviceConnected.NotConnected)

                ElseIf Not IsNothing(IOLM.IOL_Master_Port(Port).Device) AndAlso _
                        CheckEvent(evt, 0, CI.eEventMode.ERROR_DISAPPEARS, CI.eEventType.Unknown, True, &H10) Then

                    ' Let's go online
                    IOLM.IOL_Master_Port(Port).DeviceConnected = CI.eDeviceConnected.Connected
                    ' The reconnect state is not set to its final value here: the mode request is
                    ' asynchronous, and IOL_EventHandler1 overwrites DeviceConnected with what the
                    ' master reports.
                    IOLM.MCI.IOL_GetModeReq(Port, AddressOf IOL_EventHandler1)

                End If


            ' These data-storage codes only update DSstate and the status text through DS_State.
            Case &H28, &H29, &H2A, &H2B, &H2C, &H2F
                DS_State(Port, evt.EventCode)

            ' Code &H32 is forwarded to cmd_DS_Download2 for this port.
            Case &H32
                cmd_DS_Download2(Port)

            ' Code &H33 is forwarded to cmd_DS_Upload2 for this port.
            Case &H33
                cmd_DS_Upload2(Port)

        End Select

        ' Every event, including the ones handled above, is queued on the device. Events for ports
        ' without a device are dropped here.
        If Not IsNothing(IOLM.IOL_Master_Port(Port).Device) Then
            IOLM.IOL_Master_Port(Port).Device.EventQueue.Enqueue(evt)
        End If
    End Sub

    ''' <summary>
    ''' Maps a data-storage event code to the port's DSstate and refreshes tb_DS_State when that
    ''' port is the selected one. Of the codes handled here, only &amp;H28 yields DOWNLOADING; every
    ''' other handled code, upload start included, sets OFFLINE.
    ''' </summary>
    Private Sub DS_State(ByVal Port As UInt32, ByVal EventCode As UInt32)

        ' Events can arrive on a worker thread, so the call is re-invoked on the textbox's thread
        ' before any control is touched.
        If tb_DS_State.InvokeRequired Then
            tb_DS_State.Invoke(New dlg_DS_State(AddressOf DS_State), Port, EventCode)
            Return
        End If

        Select Case EventCode

            Case &H28   ' Download started
                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.DOWNLOADING
                ' The grid's first selected row is mapped to a port id; the textbox changes only
                ' when that id equals the event's port. This assumes the grid has a selected row.
                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.DOWNLOADING.ToString
                End If

            ' Download finished is recorded as OFFLINE, the same as the failure and abort codes.
            Case &H29   ' Download finished. If selected port, and device online => update/refresh. Depend on Profile Device Identity. connection extensive diagnostics.

                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.OFFLINE

                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.OFFLINE.ToString
                End If

            Case &H2A   ' Download failed
                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.OFFLINE

                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.OFFLINE.ToString
                End If

            Case &H2B   ' Upload started
                ' Upload start is also recorded as OFFLINE; no upload-specific state is set.
                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.OFFLINE
                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.OFFLINE.ToString
                End If

            Case &H2C   ' Upload finished
                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.OFFLINE
                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.OFFLINE.ToString
                End If

            Case &H2F   ' Upload/download aborted by user
                IOLM.IOL_Master_Port(Port).DSstate = CI.eDSState.OFFLINE
                If IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id = Port Then
                    ' Port of selected device is concerned
                    tb_DS_State.Text = CI.eDSState.OFFLINE.ToString
                End If

        End Select

    End Sub

    ''' <summary>
    ''' Callback for the mode request made when a device comes back. It copies the reported
    ''' DeviceConnected value to the port and then notifies the device's DCI.
    ''' </summary>
    Private Sub IOL_EventHandler1(ByVal Port As UInt32, ByRef PortMode As CI.clsPortMode, ByRef err As CI.eError)

        IOLM.IOL_Master_Port(Port).DeviceConnected = PortMode.DeviceConnected
        IOLM.IOL_Master_Port(Port).Device.DCI.CommStateChanged(PortMode.DeviceConnected)

    End Sub

    ''' <summary>
    ''' Returns True only when every criterion matches the event. Instance and Type act as wildcards
    ''' when Unknown is passed, while Mode, LocalGenerated and EventCode are always compared.
    ''' </summary>
    Private Function CheckEvent(ByVal evt As CI.clsEvent, ByVal Instance As CI.eEventInstance, ByVal Mode As CI.eEventMode, ByVal Type As CI.eEventType, ByVal LocalGenerated As Boolean, ByVal EventCode As UInt16) As Boolean
        ' Result starts True and any mismatch clears it. An event with Mode ERROR_APPEARS checked
        ' against ERROR_DISAPPEARS returns False even if all else matches.
        Dim Result As Boolean = True

        If Instance <> CI.eEventInstance.Unknown AndAlso evt.Instance <> Instance Then Result = False
        If evt.Mode <> Mode Then Result = False
        If Type <> CI.eEventType.Unknown AndAlso evt.Type <> Type Then Result = False
        If evt.LocalGenerated <> LocalGenerated Then Result = False
        If evt.EventCode <> EventCode Then Result = False

        Return Result

    End Function
#End Region

#Region "GoOnline/GoOffline"
    ''' <summary>
    ''' Full offline transition: stops the SIO timer, tells every device's DCI it is offline,
    ''' disconnects from the master, clears MasterConfigState and then rebuilds the grid and the
    ''' dependent controls.
    ''' </summary>
    Public Sub GoOffline()
        Dim PortIndex As Integer

        ' The timer is stopped first so no SIO tick repaints rows while the grid is rebuilt.
        TimerSIO.Enabled = False

        For PortIndex = 0 To IOLM.GetNbOfPorts - 1
            ' Ports without a device, or with a device lacking a DCI, are skipped.
            If Not IsNothing(IOLM.IOL_Master_Port_byRow(PortIndex).Device) AndAlso Not IsNothing(IOLM.IOL_Master_Port_byRow(PortIndex).Device.DCI) Then
                IOLM.IOL_Master_Port_byRow(PortIndex).Device.DCI.CommStateChanged(CI.eDeviceConnected.Offline)
            End If
        Next PortIndex
        IOLM.MCI.IOL_DisconnectReq()
        IOLM.MasterConfigState = 0


        ' The grid rebuild, DisplayControl and DistributePDAccess run after the state reset, so
        ' they see the master as disconnected.
        InitConfig()

        DisplayControl()

        DistributePDAccess()

    End Sub

    ''' <summary>
    ''' Same local teardown as GoOffline, but it sends no IOL_DisconnectReq and leaves
    ''' MasterConfigState unchanged.
    ''' </summary>
    Public Sub GoOffline1(ByRef err As CI.eError)
        Dim PortIndex As Integer

        TimerSIO.Enabled = False

        For PortIndex = 0 To IOLM.GetNbOfPorts - 1
            If Not IsNothing(IOLM.IOL_Master_Port_byRow(PortIndex).Device) AndAlso Not IsNothing(IOLM.IOL_Master_Port_byRow(PortIndex).Device.DCI) Then
                IOLM.IOL_Master_Port_byRow(PortIndex).Device.DCI.CommStateChanged(CI.eDeviceConnected.Offline)
            End If
        Next PortIndex

        InitConfig()
        DisplayControl()
        DistributePDAccess()

    End Sub
#End Region

#Region "Initialization"

    ''' <summary>
    ''' Fills the master details panel from the master type and instance data, then adapts labels
    ''' and visibility to the fieldbus type. Fieldbus types not listed keep the previous visibility.
    ''' </summary>
    Private Sub SetMasterUI()
        tb_IOLM_VendorName.Text = IOLM.MasterType.DeviceIdentity.vendorName
        Pb_Vendor.Image = IOLM.MasterType.DeviceIdentity.vendorLogo
        Pb_Master.Image = IOLM.MasterType.DeviceIdentity.devicePicture

        tb_IOLM_Name.Text = IOLM.MasterType.GetDeviceName
        tb_IOLM_Revision.Text = IOLM.MasterInstanceData.RevisionFirmware

        ' The stack revision is appended only when present; firmware "V1" with stack "S2" shows
        ' "V1/S2".
        If IOLM.MasterInstanceData.RevisionIOLStack <> "" Then
            tb_IOLM_Revision.Text &= "/" & IOLM.MasterInstanceData.RevisionIOLStack
        End If

        tb_IOLM_NameOfStation.Text = IOLM.MasterInstanceData.NameOfStation
        tb_IOLM_IOL_Revision.Text = IOLM.MasterType.IOLINK_Revision

        Pb_BusType.Image = IOLM.MasterType.FieldbusInterface.logo

        Select Case IOLM.MasterType.FieldbusInterface.type

            ' These three fieldbus types show IP and MAC and hide the station name.
            Case modCommNetProfile.eFBCommNetProfile.Modbus_TCP, _
                 modCommNetProfile.eFBCommNetProfile.DeviceNet, _
                 modCommNetProfile.eFBCommNetProfile.EtherNET_IP

                lbl_IOLM_NameOfStation.Visible = False
                tb_IOLM_NameOfStation.Visible = False

                lbl_IOLM_IP.Text = msg("lbl_IOLM_IP_1", "IP Address")
                tb_IOLM_IP.Text = IOLM.MasterInstanceData.IPAddress

                lbl_IOLM_MAC.Visible = True
                tb_IOLM_MAC.Visible = True

                tb_IOLM_MAC.Text = IOLM.MasterInstanceData.MACAddress
                lbl_IOLM_MAC.Text = msg("lbl_IOLM_MAC_1", "MAC Address")

            Case modCommNetProfile.eFBCommNetProfile.ProfiNET

                lbl_IOLM_NameOfStation.Visible = True
                tb_IOLM_NameOfStation.Visible = True

                lbl_IOLM_IP.Text = msg("lbl_IOLM_IP_1", "IP Address")
                tb_IOLM_IP.Text = IOLM.MasterInstanceData.IPAddress

                ' On ProfiNET, a master reached over UART hides both the MAC fields and the
                ' revision fields.
                Dim hideMAC_Address As Boolean = IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type = IOLDT_MC.clsMasterType.eMasterToolCommunicationType.UART

                lbl_IOLM_MAC.Visible = Not hideMAC_Address
                tb_IOLM_MAC.Visible = Not hideMAC_Address

                tb_IOLM_MAC.Text = IOLM.MasterInstanceData.MACAddress
                lbl_IOLM_MAC.Text = msg("lbl_IOLM_MAC_1", "MAC Address")

                tb_IOLM_Revision.Visible = Not hideMAC_Address
                lbl_IOLM_Revision.Visible = Not hideMAC_Address

            ' EtherCAT reuses the IP textbox under the label "Address" and hides MAC and revision.
            Case modCommNetProfile.eFBCommNetProfile.EtherCAT

                lbl_IOLM_NameOfStation.Visible = False
                tb_IOLM_NameOfStation.Visible = False

                lbl_IOLM_IP.Text = msg("lbl_IOLM_IP_2", "Address")
                tb_IOLM_IP.Text = IOLM.MasterInstanceData.IPAddress

                lbl_IOLM_MAC.Visible = False
                tb_IOLM_MAC.Visible = False
                lbl_IOLM_MAC.Text = ""

                lbl_IOLM_Revision.Visible = False
                tb_IOLM_Revision.Visible = False

            ' User1 reuses the IP and MAC boxes for the COM port and the serial number.
            Case modCommNetProfile.eFBCommNetProfile.User1

                lbl_IOLM_NameOfStation.Visible = False
                tb_IOLM_NameOfStation.Visible = False

                lbl_IOLM_IP.Text = msg("lbl_IOLM_IP_3", "COM Port")
                tb_IOLM_IP.Text = IOLM.MasterInstanceData.CommRef

                lbl_IOLM_MAC.Visible = True
                tb_IOLM_MAC.Visible = True

                lbl_IOLM_MAC.Text = msg("lbl_IOLM_MAC_2", "Serial Nb")
                tb_IOLM_MAC.Text = IOLM.MasterInstanceData.SerialNumber

        End Select

    End Sub

    ''' <summary>
    ''' Rebuilds every grid row from the current port configuration while keeping the selected row
    ''' position. It then raises one selection change so the dependent panels refresh.
    ''' </summary>
    Private Sub InitConfig()
        If DGV_Ports.InvokeRequired Then
            DGV_Ports.Invoke(New dlg_InitConfig(AddressOf InitConfig))
            Return
        End If
        ' doNothing marks a rebuild in progress. A nested call made while it is set returns at
        ' once, and it is cleared only after the new selection is made.
        If doNothing Then Exit Sub
        doNothing = True

        Cursor = Cursors.Default

        ' Everything below needs the grid's columns; with none, nothing is rebuilt.
        If DGV_Ports.Columns.Count > 0 Then
            ' Module, port and pin columns are shown only when the master type supplies a
            ' non-empty header text, which then becomes the column header.
            If IOLM.MasterType.moduleNameHeader <> "" Then
                DGV_Ports.Columns("p_Module").Visible = True
                DGV_Ports.Columns("p_Module").HeaderText = IOLM.MasterType.moduleNameHeader
            Else
                DGV_Ports.Columns("p_Module").Visible = False
            End If

            If IOLM.MasterType.portNameHeader <> "" Then
                DGV_Ports.Columns("p_Port").Visible = True
                DGV_Ports.Columns("p_Port").HeaderText = IOLM.MasterType.portNameHeader
            Else
                DGV_Ports.Columns("p_Port").Visible = False
            End If

            If IOLM.MasterType.pinNameHeader <> "" Then
                DGV_Ports.Columns("p_Pin").Visible = True
                DGV_Ports.Columns("p_Pin").HeaderText = IOLM.MasterType.pinNameHeader
            Else
                DGV_Ports.Columns("p_Pin").Visible = False
            End If

            Dim selRowIndex As Integer = 0
            ' The old selection index is saved before Rows.Clear so it can be restored further
            ' down.
            If DGV_Ports.SelectedRows.Count > 0 Then selRowIndex = DGV_Ports.SelectedRows(0).Index
            DGV_Ports.Rows.Clear()

            For i As Integer = 0 To IOLM.GetNbOfPorts - 1

                With IOLM.IOL_Master_Port_byRow(i)

                    ' Rows are added in port order, so Rows(i) corresponds to
                    ' IOL_Master_Port_byRow(i), the mapping the SIO ticks rely on.
                    DGV_Ports.Rows.Add()

                    ' Module/Port/Pin
                    DGV_Ports.Rows(i).Cells("p_Module").Value = .ModuleName
                    DGV_Ports.Rows(i).Cells("p_Port").Value = .PortName
                    DGV_Ports.Rows(i).Cells("p_Pin").Value = .PinName

                    Dim cnp As New modCommNetProfile.clsIOLCommNetProfile(.Physics.CommNetProfile, .Physics.Technology)

                    ' Type of port
                    DGV_Ports.Rows(i).Cells("p_PortType").Value = modCommNetProfile.ImageListCNP.Images.Item(cnp.ImageName)
                    ' The ICNP_0405_BRS profile gets the technology text as its tooltip; every
                    ' other profile gets the profile text.
                    If cnp.CommNetProfile = modCommNetProfile.eIOLCommNetProfile.ICNP_0405_BRS Then
                        DGV_Ports.Rows(i).Cells("p_PortType").ToolTipText = cnp.TechnologyText
                    Else
                        DGV_Ports.Rows(i).Cells("p_PortType").ToolTipText = cnp.Text
                    End If

                    ' Mode Parameters
                    Dim mode As New IOLDT_MC.clsMasterType.cls_iolink_modes
                    Dim modeDetail As New IOLDT_MC.clsMasterType.cls_iolink_modeDetails

                    ' The enum name is looked up in GetModeText's table; names missing from that
                    ' table, such as SYNCHRO_PULSE, display as "unknown".
                    DGV_Ports.Rows(i).Cells("p_Mode").Value = GetModeText(.PortMode.ToString, True)

                    Dim mode_detailLabel As String = ""
                    Dim p_inp_img As Image, p_out_img As Image
                    ' Sets the details label and the starting LED images. Input-capable SIO modes
                    ' start with the input LED off, output-capable ones with the output off, and
                    ' the SIO ticks later update both.
                    Select Case .PortMode

                        Case CI.eConfiguredMode.SIO_INPUT

                            ' PortModeDetails is cast to eModeDetails and its name translated
                            ' through GetModeDetailsText.
                            mode_detailLabel = GetModeDetailsText(CType(.PortModeDetails, CI.eModeDetails).ToString, True)

                            p_inp_img = My.Resources.SIO_LED_Off
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.NO_CONFIG
                            mode_detailLabel = ""
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.SIO_LEVEL_Q
                            mode_detailLabel = GetModeDetailsText(CType(.PortModeDetails, CI.eModeDetails).ToString, True)
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.SYNCHRO_PULSE
                            ' Synchro pulse details are shown as a raw number in milliseconds; a
                            ' value of 10 displays as "10 ms".
                            mode_detailLabel = .PortModeDetails.ToString & " ms"
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.SYNCHRO_SWITCHING_SIGNAL
                            mode_detailLabel = GetModeDetailsText(CType(.PortModeDetails, CI.eModeDetails).ToString, True)
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.DEACTIVATED
                            mode_detailLabel = ""
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.SIO_OUTPUT
                            mode_detailLabel = ""
                            p_inp_img = My.Resources.SIO_LED_Off
                            p_out_img = My.Resources.SIO_Out_Off

                        Case CI.eConfiguredMode.SIO_INPUT_Q
                            mode_detailLabel = GetModeDetailsText(CType(.PortModeDetails, CI.eModeDetails).ToString, True)
                            p_inp_img = My.Resources.SIO_LED_Off
                            p_out_img = My.Resources.SIO_LED_None

                        Case CI.eConfiguredMode.SIO_INOUT ' INPUT_OUTPUT_Q ??

                            ' Input data
                            ' check IOLINK_PD_Out_Q

                            mode_detailLabel = GetModeDetailsText(CType(.PortModeDetails, CI.eModeDetails).ToString, True)

                            p_inp_img = My.Resources.SIO_LED_Off
                            p_out_img = My.Resources.SIO_Out_Off

                        ' Unlisted modes show no input LED but an output LED in its off state.
                        Case Else

                            mode_detailLabel = ""
                            p_inp_img = My.Resources.SIO_LED_None
                            p_out_img = My.Resources.SIO_LED_Off

                    End Select

                    DGV_Ports.Rows(i).Cells("p_ModeDetails").Value = mode_detailLabel
                    DGV_Ports.Rows(i).Cells("p_Inp").Value = p_inp_img
                    DGV_Ports.Rows(i).Cells("p_Out").Value = p_out_img

                    ' With an IODD device type, the vendor and name come from the device identity.
                    ' A generic device shows its generic name with a "no IODD available" tooltip,
                    ' and a device with neither gets blank cells. Ports without a device keep the
                    ' empty cells of the new row.
                    If Not IsNothing(.Device) Then
                        If Not IsNothing(.Device.DeviceType) Then
                            DGV_Ports.Rows(i).Cells("p_Vendor").Value = .Device.DeviceType.ProfileBody.DeviceIdentity.vendorName
                            DGV_Ports.Rows(i).Cells("p_Device").Value = .DeviceName
                            DGV_Ports.Rows(i).Cells("p_Device").ToolTipText = .DeviceDescription()
                        Else
                            If Not IsNothing(IOLM.IOL_Master_Port_byRow(i).Device.GenericDevice) Then
                                DGV_Ports.Rows(i).Cells("p_Vendor").Value = ""
                                DGV_Ports.Rows(i).Cells("p_Device").Value = .Device.GenericDevice.GetGenericName
                                DGV_Ports.Rows(i).Cells("p_Device").ToolTipText = msg("NoIODD", "no IODD available")
                            Else
                                DGV_Ports.Rows(i).Cells("p_Vendor").Value = ""
                                DGV_Ports.Rows(i).Cells("p_Device").Value = ""
                                DGV_Ports.Rows(i).Cells("p_Device").ToolTipText = ""
                            End If
                        End If
                    End If

                End With

            Next i
            ResizeColumns()
            ' The saved index is clamped to the new row count: a previous selection of row 7 with
            ' only 4 rows now selects row 3.
            If DGV_Ports.Rows.Count > 0 Then DGV_Ports.Rows(Math.Min(selRowIndex, DGV_Ports.Rows.Count - 1)).Selected = True
            doNothing = False
            ' The selection handler is called once, after doNothing is cleared, with Nothing
            ' arguments.
            DGV_Ports_SelectionChanged(Nothing, Nothing)
        End If

    End Sub

    Private Sub DGV_Ports_ColumnWidthChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewColumnEventArgs) Handles DGV_Ports.ColumnWidthChanged
        ResizeColumns()
    End Sub

    ''' <summary>
    ''' Stretches the p_Device column so all columns fill the grid width, and shows column headers
    ''' only when there are rows.
    ''' </summary>
    Private Sub ResizeColumns()
        If DGV_Ports.Rows.Count > 0 Then

            ' calculate the width of DevName column
            Dim w As Integer = 0

            ' w sums the width of every displayed column, p_Device included; hidden module, port
            ' and pin columns are left out.
            If DGV_Ports.Columns("p_Module").Visible Then w += DGV_Ports.Columns("p_Module").Width
            If DGV_Ports.Columns("p_Port").Visible Then w += DGV_Ports.Columns("p_Port").Width
            If DGV_Ports.Columns("p_Pin").Visible Then w += DGV_Ports.Columns("p_Pin").Width
            w += DGV_Ports.Columns("p_PortType").Width
            w += DGV_Ports.Columns("p_Mode").Width
            w += DGV_Ports.Columns("p_ModeDetails").Width
            w += DGV_Ports.Columns("p_Vendor").Width
            w += DGV_Ports.Columns("p_Device").Width

            w += DGV_Ports.Columns("p_Out").Width
            w += DGV_Ports.Columns("p_Inp").Width

            ' 360 = max 'width' of Vendor column
            If DGV_Ports.Columns("p_Vendor").Width > 360 Then DGV_Ports.Columns("p_Vendor").Width = 360

            ' available width for DevName column
            Dim availableWidth As Integer
            ' Visible rows are estimated as grid height divided by the first row's height, minus
            ' one. With height 200 and row height 22 that is 8, so 9 or more rows reserve 20 px
            ' for the scrollbar and fewer reserve 4.
            If DGV_Ports.Rows.Count > DGV_Ports.Height \ DGV_Ports.Rows(0).Height - 1 Then
                availableWidth = DGV_Ports.Width - w - 20   ' scrollbar present
            Else
                availableWidth = DGV_Ports.Width - w - 4    ' scrollbar is not present
            End If
            With DGV_Ports.Columns("p_Device")
                ' Adding availableWidth sets p_Device to the grid width minus the other columns
                ' and the margin. For example, a grid of 800, other columns of 500 and a device
                ' column of 150 give w 650, availableWidth 146 and a new width of 296.
                .Width = .Width + availableWidth
            End With

            DGV_Ports.ColumnHeadersVisible = True
        Else
            DGV_Ports.ColumnHeadersVisible = False
        End If
    End Sub


    ''' <summary>
    ''' Removes the device from a grid row. Its GUI is closed while the reference still exists, then
    ''' the port's configured identity and data-storage settings are reset, the grid is rebuilt and
    ''' dependents are notified.
    ''' </summary>
    Private Sub DeleteIOLFromMaster(ByVal Row As Integer)
        ' The close must come before the Device reference is cleared below, because it receives
        ' that device object.
        GUI_Device_Close(IOLM.IOL_Master_Port_byRow(Row).Device)

        IOLM.IOL_Master_Port_byRow(Row).Device = Nothing
        IOLM.IOL_Master_Port_byRow(Row).ConfiguredDeviceID = 0
        IOLM.IOL_Master_Port_byRow(Row).ConfiguredRevisionID = IOLDT_IODI.iIODI.eIOLRevision.unknown
        IOLM.IOL_Master_Port_byRow(Row).ConfiguredSerialNumber = ""
        IOLM.IOL_Master_Port_byRow(Row).ConfiguredVendorID = 0
        IOLM.IOL_Master_Port_byRow(Row).ProductId = ""
        IOLM.IOL_Master_Port_byRow(Row).DSconfigure = CI.eDSConfigure.reset
        IOLM.IOL_Master_Port_byRow(Row).InspectionLevel = CI.eInspectionLevel.NO_CHECK
        IOLM.IOL_Master_Port_byRow(Row).DSdata = ""
        IOLM.IOL_Master_Port_byRow(Row).SelectedVariantIndex = 0

        InitConfig()
        ' The row is selected again explicitly after the rebuild, before GUI_Device_Changed runs.
        DGV_Ports.Rows(Row).Selected = True
        GUI_Device_Changed()
    End Sub


    ''' <summary>
    ''' Rebuilds the mode context menu on every opening from the IO functions of the module channel
    ''' behind the row under the mouse.
    ''' </summary>
    Private Sub CMS_DGV_Ports_Mode_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS_DGV_Ports_Mode.Opening
        CMS_DGV_Ports_Mode.Items.Clear()

        ' The row index under the mouse is mapped to a module index and a channel index of the
        ' master type.
        With IOLM.MasterType.GetModuleChannelIndex(mouseLocation.RowIndex)
            With IOLM.MasterType.IOModules(.ModuleIndex).IOModuleType.IOChannels(.ChannelIndex)
                For i As Integer = 0 To .IOFunction.Length - 1
                    With .IOFunction(i)
                        Dim t As String = GetModeText(.mode, True)
                        Dim descr As String = GetModeDetailsText(.modeDetails, True)
                        ' Each entry reads "mode, details", or just the mode when the details text
                        ' is empty.
                        If descr <> "" Then
                            Insert_Element_CMS_Mode_Array(t & ", " & descr)
                        Else
                            Insert_Element_CMS_Mode_Array(t)
                        End If
                    End With
                Next i
            End With
        End With

        ' The clicked row becomes the selected row and is stored in SelectedRow for the chosen
        ' menu action.
        DGV_Ports.Rows(mouseLocation.RowIndex).Selected = True
        SelectedRow = mouseLocation.RowIndex
    End Sub

    ''' <summary>
    ''' Translates between mode code names and display texts using a flat array of pairs: even
    ''' positions hold codes and odd positions their texts. With toText True "SIO_INOUT" gives
    ''' "DIO"; with False "DIO" gives "SIO_INOUT". Anything unmatched returns "unknown".
    ''' </summary>
    Private Function GetModeText(ByVal mode As String, ByVal toText As Boolean) As String

        Dim modes() As String = { _
                                "IOLINK_OP", "IO-Link", _
                                "IOLINK_PO", "IO-Link PO", _
                                "IOLINK_PO_FALLBACK", "IO-Link PO FB", _
                                "IOLINK_FALLBACK", "IO-Link FB", _
                                "SIO_INPUT", "DI", _
                                "SIO_OUTPUT", "DO", _
                                "SIO_INOUT", "DIO", _
                                "NC", "nc"}

        Dim i As Integer
        ' The loop steps by 2 so i always lands on a code and i + 1 on its display text.
        For i = 0 To modes.Length - 1 Step 2

            If toText Then
                If modes(i) = mode Then
                    Return modes(i + 1)
                End If
            Else
                If modes(i + 1) = mode Then
                    Return modes(i)
                End If
            End If
        Next
        Return "unknown"
    End Function


#End Region


End Class
