' Handles the master panel's commands: discovering and assigning an IO-Link master, refreshing
' which controls are visible and editable, checking the port configuration, and moving data
' storage content between master and PC or starting upload and download on the master. Assignment
' copies discovery results into IOLM.MasterInstanceData and pushes the new CommRef to each
' attached device before DisplayControl redraws the panel. Long operations share state through
' control-level flags. cmd_CheckConfig_active guards the configuration check and is cleared by its
' callbacks. DSContentUpDown_Busy, _Waiting, _Error and _Data let the PC transfer loops wait on
' completion callbacks. Callbacks that may arrive off the UI thread marshal themselves back
' through Invoke before touching controls.
Option Explicit On
Imports IOLDT_MC.clsMasterType
Imports IOLDT_M
Imports IOLDT_M.Master_Interface
Imports IOLDT_C.modCommon
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_CI.CI_LLI
Imports IOLDT_CI.CI
Imports IOLDT_IODI.IO_LinkDataInterface
Imports IOLDT_CI
Imports IOLDT_D

Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Opens the discovery dialog for the master's fieldbus type and assigns each master the user
    ''' picked. USB passes the link-layer interface as the fourth argument, while the network
    ''' profiles pass it as the third. For any other fieldbus type, open is not called before
    ''' ShowDialog.
    ''' </summary>
    Private Sub cmd_Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_Search.Click
        Dim f As New frmMasterDiscovery
        Dim i As Integer

        Select Case IOLM.MasterType.FieldbusInterface.type
            Case eFBCommNetProfile.USB
                f.open(IOLM.MasterType.FieldbusInterface.type, IOLM.MasterType, Nothing, IOLM.LLI, Nothing, Me.MCtg_BL)
            Case eFBCommNetProfile.EtherCat, eFBCommNetProfile.PROFINET_IO, eFBCommNetProfile.EthernetIP, eFBCommNetProfile.ModbusTCP
                f.open(IOLM.MasterType.FieldbusInterface.type, IOLM.MasterType, IOLM.LLI, Nothing, Nothing, Me.MCtg_BL)
        End Select
        f.ShowDialog(Me)

        ' Each selected master goes through AssignMaster in order, and each accepted assignment
        ' overwrites the same IOLM fields, so of several picks the last accepted one remains.
        If f.SelectedMaster.Length > 0 Then
            For i = 0 To f.SelectedMaster.Length - 1
                AssignMaster(f.SelectedMaster(i))
            Next i
        End If
    End Sub

    ''' <summary>
    ''' Rejects a discovered master whose UniqueDeviceIdentifier is already in use; otherwise copies
    ''' its identity into IOLM and the text boxes. Without a project only IOLM itself is checked, so
    ''' re-assigning the same master is refused; with a project every master in it is scanned.
    ''' Returns silently on Nothing.
    ''' </summary>
    Public Sub AssignMaster(ByRef df As clsMasterDiscoveryGet)
        If IsNothing(df) = True Then Exit Sub
        Dim assigned As Boolean = False
        If IsNothing(vProject) = True Then
            If IOLM.MasterInstanceData.UniqueDeviceIdentifier = df.UniqueDeviceIdentifier Then
                assigned = True
            End If
        Else
            Dim i As Integer
            For i = 0 To vProject.GetNbOfMasters() - 1
                If vProject.GetMaster(i).MasterInstanceData.UniqueDeviceIdentifier = df.UniqueDeviceIdentifier Then
                    assigned = True
                    Exit For
                End If
            Next i
        End If
        If assigned = False Then
            ' USB masters are identified by USB_DeviceId and addressed by COM port, which is
            ' stored as CommRef and also in the IP field. Network masters are identified and shown
            ' by MAC address and addressed by IP.
            Select Case IOLM.MasterType.FieldbusInterface.type
                Case eFBCommNetProfile.USB
                    IOLM.MasterInstanceData.UniqueDeviceIdentifier = df.USB_DeviceId
                    IOLM.MasterInstanceData.SerialNumber = df.SerialNumber
                    tb_IOLM_MAC.Text = df.SerialNumber
                    ' Example: Version "2.1" with IOStackRevision "1.1.3" shows "2.1/1.1.3"; with
                    ' an empty stack revision only "2.1" is shown.
                    If Not df.IOStackRevision = "" Then
                        tb_IOLM_Revision.Text = df.Version + "/" + df.IOStackRevision
                    Else
                        tb_IOLM_Revision.Text = df.Version
                    End If
                    IOLM.MasterInstanceData.RevisionFirmware = df.Version
                    IOLM.MasterInstanceData.RevisionIOLStack = df.IOStackRevision
                    tb_IOLM_NameOfStation.Text = df.ProductName + " (" + df.COMPort + ")"
                    IOLM.MasterInstanceData.NameOfStation = df.ProductName + " (" + df.COMPort + ")"
                    IOLM.MasterInstanceData.CommRef = df.COMPort
                    tb_IOLM_IP.Text = df.COMPort
                    IOLM.MasterInstanceData.IPAddress = df.COMPort
                    ' The first three characters of the stack revision serve as the IO-Link
                    ' revision for USB masters (e.g. "1.1.3" gives "1.1"). Network masters take it
                    ' from the master type instead.
                    tb_IOLM_IOL_Revision.Text = Mid(df.IOStackRevision, 1, 3)
                Case eFBCommNetProfile.EtherCat, eFBCommNetProfile.PROFINET_IO, eFBCommNetProfile.EthernetIP, eFBCommNetProfile.ModbusTCP
                    IOLM.MasterInstanceData.UniqueDeviceIdentifier = df.MACAddress
                    IOLM.MasterInstanceData.MACAddress = df.MACAddress
                    tb_IOLM_MAC.Text = df.MACAddress
                    tb_IOLM_Revision.Text = df.Version
                    IOLM.MasterInstanceData.RevisionFirmware = df.Version
                    IOLM.MasterInstanceData.RevisionIOLStack = df.IOStackRevision
                    tb_IOLM_NameOfStation.Text = df.NameOfStation
                    IOLM.MasterInstanceData.NameOfStation = df.NameOfStation
                    tb_IOLM_IP.Text = df.IPAddress
                    IOLM.MasterInstanceData.IPAddress = df.IPAddress
                    IOLM.MasterInstanceData.CommRef = df.IPAddress
                    tb_IOLM_IOL_Revision.Text = IOLM.MasterType.IOLINK_Revision
            End Select

            ' Devices already on ports hold their own copy of the master's CommRef, so each one
            ' and its DCI are updated here to match the new assignment.
            Dim j As Integer
            For j = 0 To IOLM.GetNbOfPorts() - 1
                If IsNothing(IOLM.IOL_Master_Port(j).Device) = False Then
                    IOLM.IOL_Master_Port(j).Device.MyMaster.CommRef = IOLM.MasterInstanceData.CommRef
                    IOLM.IOL_Master_Port(j).Device.DCI.AssignNewCommRef(IOLM.MasterInstanceData.CommRef)
                End If
            Next j
            ' Redraw and notify listeners only after IOLM and the devices hold the new data.
            DisplayControl()
            GUI_Device_Changed.Invoke()
        Else
            MsgBox(msg("AlreadyAssigned", "The IO-Link master is already assigned"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, cTitel)
        End If

    End Sub

    ''' <summary>
    ''' Recomputes the visible, enabled and read-only state of the panel controls from the
    ''' connection state, MasterConfigState bits, master tool communication type and the selected
    ''' port. When called off the UI thread, it re-posts itself through tb_DS_State.
    ''' </summary>
    Private Sub DisplayControl()
        If Me.tb_DS_State.InvokeRequired = True Then
            Me.tb_DS_State.Invoke(New dlg_DisplayControl(AddressOf DisplayControl))
            Exit Sub
        End If

        Dim Online As Boolean = IOLM.MCI.IOL_IsConnected()
        Dim portEnableOfflineAssignmentAllowed As Boolean = False
        Dim masterConfigEnabled As Boolean = False

        ' Parameter-writing mode holds only for IOLCall communication with revision "V1"; when it
        ' holds, the data storage group box and the PC transfer controls are hidden.
        Dim EnableWriteParam As Boolean = (IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type = eMasterToolCommunicationType.IOLCall) And (IOLM.MasterType.FieldbusInterface.MasterToolCommunication.revision = "V1")

        ' Without a selected row, P stays a freshly constructed port, and the mode switch below
        ' runs on its default values.
        Dim P As New IOLDT_M.Master_Interface.clsIOL_Master_Port
        If Me.DGV_Ports.SelectedRows.Count > 0 Then P = IOLM.IOL_Master_Port_byRow(Me.DGV_Ports.SelectedRows.Item(0).Index)
        ' Offline port assignment requires the lowest three bits of MasterConfigState to be clear,
        ' no fixed configuration and an offline master. For example, a state of 8 allows it, while
        ' 5 does not.
        portEnableOfflineAssignmentAllowed = ((IOLM.MasterConfigState And 4) = 0) And _
                                             ((IOLM.MasterConfigState And 2) = 0) And _
                                             ((IOLM.MasterConfigState And 1) = 0)
        portEnableOfflineAssignmentAllowed = portEnableOfflineAssignmentAllowed And (vFixedConfiguration = False) And (Online = False)

        ' Pass-through masters get no master configuration commands, so on-master upload,
        ' download, clear and PC transfer stay hidden for them.
        masterConfigEnabled = (IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type <> eMasterToolCommunicationType.IOLMasterPassThrough)

        Me.cmd_Search.Visible = (Online = False) And Not (IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type = eMasterToolCommunicationType.IOLMasterPassThrough)
        Select Case IOLM.MasterType.FieldbusInterface.type
            Case eFBCommNetProfile.EtherCat, eFBCommNetProfile.PROFINET_IO, eFBCommNetProfile.EthernetIP, eFBCommNetProfile.ModbusTCP
                ' Blink is offered only for network masters that are offline, already assigned an
                ' identifier, not pass-through and not marked as lacking blink support.
                cmd_Blink.Visible = (Online = False) And _
                                        (Not IOLM.MasterInstanceData.UniqueDeviceIdentifier = "") And _
                                        (Not IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type = eMasterToolCommunicationType.IOLMasterPassThrough) And _
                                        (IOLM.MasterType.FieldbusInterface.MasterToolCommunication.blinkNotSupported = False)
            Case Else
                cmd_Blink.Visible = False
        End Select
        Me.CMS_DGV_Ports_Mode.Enabled = Online = False And portEnableOfflineAssignmentAllowed
        Me.CMS_DGV_Ports_Device_Delete.Visible = Online = False

        Me.cmd_CheckConfig.Visible = Online

        Me.lbl_DS_PC_Transfer.Visible = ((Online = True) And (EnableWriteParam = False) And (masterConfigEnabled = True))
        Me.cmd_DS_Download_PC.Visible = ((Online = True) And (EnableWriteParam = False) And (masterConfigEnabled = True))
        Me.cmd_DS_Upload_PC.Visible = ((Online = True) And (EnableWriteParam = False) And (masterConfigEnabled = True))

        Me.GB_DS.Visible = (EnableWriteParam = False)
        ' When Custom.AddIn.C3 contains a particular text, on-master upload and download stay
        ' hidden regardless of the connection state.
        If (InStr(Custom.AddIn.C3, "Fentavo")) = 0 Then
            Me.cmd_DS_Upload.Visible = ((Online = True) And (masterConfigEnabled = True))
            Me.cmd_DS_Download.Visible = ((Online = True) And (masterConfigEnabled = True))
        Else
            Me.cmd_DS_Upload.Visible = False
            Me.cmd_DS_Download.Visible = False
        End If
        ' The port grid leaves 54 pixels of its group box when any PC transfer or check control is
        ' visible. When all four are hidden it leaves only 24, so the grid grows into the freed
        ' row.
        If (Me.cmd_DS_Download_PC.Visible = False) And (Me.cmd_DS_Upload_PC.Visible = False) And _
            (Me.lbl_DS_PC_Transfer.Visible = False) And (Me.cmd_CheckConfig.Visible = False) Then
            Me.DGV_Ports.Height = Me.GB_Ports.Height - 24
        Else
            Me.DGV_Ports.Height = Me.GB_Ports.Height - 54
        End If

        Me.cmd_DS_Clear.Visible = ((Online = True) And (masterConfigEnabled = True))
        ' Mode and inspection level appear as editable combo boxes when offline assignment is
        ' allowed, and as text boxes otherwise.
        Me.tb_DS_Mode.Visible = Not portEnableOfflineAssignmentAllowed
        Me.cb_DS_Mode.Visible = portEnableOfflineAssignmentAllowed

        Me.tb_InspectionLevel.Visible = Not portEnableOfflineAssignmentAllowed
        Me.cb_InspectionLevel.Visible = portEnableOfflineAssignmentAllowed

        ' Data storage commands and port fields are usable only for ports in IO-Link, IO-Link
        ' standby, disabled or deactivated SIO mode. Any other mode disables them and blanks the
        ' state box.
        Select Case P.PortMode
            Case eConfiguredMode.IO_Link, eConfiguredMode.IO_Link_Standby, eConfiguredMode.Disabled, eConfiguredMode.DeactivatedSIO
                ' Upload and download stay disabled while the port's data storage is configured as
                ' inactive, but Clear remains available.
                Me.cmd_DS_Upload.Enabled = Not (P.DSconfigure = eDSConfigure.InactivateDataStorage)
                Me.cmd_DS_Download.Enabled = Not (P.DSconfigure = eDSConfigure.InactivateDataStorage)
                Me.cmd_DS_Clear.Enabled = True
                Me.cb_DS_Mode.Enabled = True
                Me.tb_DS_State.Text = P.DSstate.ToString
                Me.cb_InspectionLevel.Enabled = True
                ' The serial number is editable only when offline assignment is allowed, a vendor
                ' ID is configured, and the low four bits of the inspection level select vendor,
                ' device and serial number checking. Unique ID and SA need only the first two
                ' conditions.
                Me.tb_Serialnumber.ReadOnly = Not portEnableOfflineAssignmentAllowed Or (Not P.ConfiguredVendorID <> 0) Or (Not (P.InspectionLevel And 15) = IOLDT_IODI.IO_LinkDataInterface.eIL_Inspection.VendorID__DeviceID__SerialNumber)
                Me.tb_UniqueId.ReadOnly = Not portEnableOfflineAssignmentAllowed Or (Not P.ConfiguredVendorID <> 0)
                Me.tb_SA.ReadOnly = Not portEnableOfflineAssignmentAllowed Or (Not P.ConfiguredVendorID <> 0)
                Me.tb_CPDL_I.ReadOnly = Not portEnableOfflineAssignmentAllowed
                ' Offline, the process data length boxes get the lighter background of an editable
                ' field; online they match the control surface.
                If Online = True Then
                    Me.tb_CPDL_I.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
                Else
                    Me.tb_CPDL_I.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLightLight)
                End If
                Me.tb_CPDL_O.ReadOnly = Not portEnableOfflineAssignmentAllowed
                If Online = True Then
                    Me.tb_CPDL_O.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
                Else
                    Me.tb_CPDL_O.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.ControlLightLight)
                End If
            Case Else
                Me.cmd_DS_Upload.Enabled = False
                Me.cmd_DS_Download.Enabled = False
                Me.cmd_DS_Clear.Enabled = False
                Me.cb_DS_Mode.Enabled = False
                Me.cb_InspectionLevel.Enabled = False
                Me.tb_DS_State.Text = ""
                Me.tb_Serialnumber.ReadOnly = True
                Me.tb_CPDL_I.ReadOnly = True
                Me.tb_CPDL_I.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
                Me.tb_CPDL_O.ReadOnly = True
                Me.tb_CPDL_O.BackColor = System.Drawing.Color.FromKnownColor(System.Drawing.KnownColor.Control)
        End Select

        ' Go Online is offered only once a master has an assigned identifier.
        Me.cmd_Online.Visible = (IOLM.MasterInstanceData.UniqueDeviceIdentifier <> "")

        If IOLM.MCI.IOL_IsConnected Then
            Me.cmd_Online.BackColor = System.Drawing.Color.LightGreen
            Me.cmd_Online.Text = msg("cmd_Online_1", "Go Offline")

            ' The PLC indicator is shown only while online, and only for non-USB, non-pass-through
            ' masters. It is green when bit 0 of MasterConfigState is set and grey otherwise.
            If (Not IOLM.MasterType.FieldbusInterface.type = eFBCommNetProfile.USB) And (Not IOLM.MasterType.FieldbusInterface.MasterToolCommunication.type = eMasterToolCommunicationType.IOLMasterPassThrough) Then
                Me.PanelPLC.Visible = True
                If (IOLM.MasterConfigState And 1) > 0 Then
                    Me.PanelPLC.BackColor = System.Drawing.Color.LightGreen
                Else
                    Me.PanelPLC.BackColor = System.Drawing.Color.LightGray
                End If
            Else
                Me.PanelPLC.Visible = False
            End If
        Else
            Me.cmd_Online.BackColor = System.Drawing.Color.LightSalmon
            Me.cmd_Online.Text = msg("cmd_Online_2", "Go Online")
            Me.PanelPLC.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Starts the asynchronous configuration check. cmd_CheckConfig_active blocks a second start
    ''' until one of the callbacks clears it.
    ''' </summary>
    Private Sub cmd_CheckConfig_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_CheckConfig.Click
        If cmd_CheckConfig_active = True Then Exit Sub
        cmd_CheckConfig_active = True

        Dim OK As Boolean = False
        Dim i As Integer

        ' At least one port must be in IO-Link, IO-Link standby or deactivated SIO mode; otherwise
        ' nothing is checked and the guard is released at once.
        For i = 0 To IOLM.GetNbOfPorts() - 1
            Select Case IOLM.IOL_Master_Port(i).PortMode
                Case eConfiguredMode.IO_Link, eConfiguredMode.IO_Link_Standby, eConfiguredMode.DeactivatedSIO
                    OK = True
            End Select
        Next i

        If OK = False Then
            cmd_CheckConfig_active = False
            Exit Sub
        End If

        Dim CIOLC As New clsCheckIOLConfig
        Dim c As System.Windows.Forms.Cursor = Me.Cursor
        ' The wait cursor set here is restored by cmd_CheckConfig1 or frmCheckIOLConfig_Show.
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' clsCheckIOLConfig drives the check and calls back into this control to open and show the
        ' result form, wait for the user's take-over choice, close a device GUI, and finish
        ' through cmd_CheckConfig1.
        CIOLC.CheckConfig(IOLM, AddressOf cmd_CheckConfig1, AddressOf frmCheckIOLConfig_Open, AddressOf frmCheckIOLConfig_Show, AddressOf frmCheckIOLConfig_TakeOver, AddressOf frmCheckIOLConfig_Device_GUI_Close, vUserRole, vLanguage, DCtg_BL)
    End Sub

    ''' <summary>
    ''' Completion callback that runs on the UI thread: it reloads the configuration, notifies
    ''' listeners, restores the cursor and releases the guard.
    ''' </summary>
    Private Sub cmd_CheckConfig1()
        If Me.InvokeRequired Then
            Me.Invoke(New dlg_cmd_CheckConfig1(AddressOf cmd_CheckConfig1))
            Exit Sub
        End If

        Call InitConfig()
        GUI_Device_Changed.Invoke()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        cmd_CheckConfig_active = False
    End Sub

    ''' <summary>
    ''' Hands the master and the RP port array to frmCIOLC before the form is shown.
    ''' </summary>
    Private Sub frmCheckIOLConfig_Open(ByRef IOLM As Master_Interface, ByRef RP() As IOLDT_M.Master_Interface.clsIOL_Master_Port)
        Me.frmCIOLC.Open(IOLM, RP)
    End Sub

    ''' <summary>
    ''' Shows the check result form owned by this control, on the UI thread, and restores the cursor
    ''' because the user now works in that form.
    ''' </summary>
    Private Sub frmCheckIOLConfig_Show()
        If Me.InvokeRequired Then
            Me.Invoke(New dlg_frmCheckIOLConfig_Show(AddressOf frmCheckIOLConfig_Show))
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.frmCIOLC.Show(Me)
    End Sub

    ''' <summary>
    ''' Polls every 200 ms until the form's TakeOver leaves NotDefined_0, blocking the calling
    ''' thread meanwhile. It then releases the guard and returns the user's choice.
    ''' </summary>
    Private Function frmCheckIOLConfig_TakeOver() As IOLDT_M.Master_Interface.eTakeOver
        Do Until Me.frmCIOLC.TakeOver <> eTakeOver.NotDefined_0
            System.Threading.Thread.Sleep(200)
        Loop
        cmd_CheckConfig_active = False
        Return Me.frmCIOLC.TakeOver
    End Function

    ''' <summary>
    ''' Releases the guard before asking listeners, through GUI_Device_Close, to close the device's
    ''' GUI.
    ''' </summary>
    Private Sub frmCheckIOLConfig_Device_GUI_Close(ByRef D As Device_Interface)
        cmd_CheckConfig_active = False
        GUI_Device_Close.Invoke(D)
    End Sub

    ''' <summary>
    ''' Reads data storage content from each IO-Link port into that port's DSdata, one port at a
    ''' time. DSContentUpDown_Busy ignores clicks while a transfer runs, and other port profiles,
    ''' including the EtherNetIP one, are skipped.
    ''' </summary>
    Private Sub cmd_DS_Upload_PC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_DS_Upload_PC.Click
        If DSContentUpDown_Busy = True Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        DSContentUpDown_Busy = True
        Dim Err As Boolean = False
        Dim i, k As Integer
        For i = 0 To IOLM.GetNbOfPorts() - 1
            Dim P As IOLDT_M.Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port(i)
            Select Case P.Physics.CommNetProfile
                Case eIOLCommNetProfile.Vers_1_0, eIOLCommNetProfile.Vers_1_1, eIOLCommNetProfile.Vers_1_1_2, eIOLCommNetProfile.Vers_V1_1
                    ' Waiting is set before the request, so a callback that arrives immediately
                    ' and clears it is not overwritten.
                    DSContentUpDown_Waiting = True
                    IOLM.MCI.IOL_DSContentGetReq(i, AddressOf DS_Upload_PC1)
                    ' The wait loop makes up to 601 passes of DoEvents plus a 10 ms sleep, roughly
                    ' six seconds, until DS_Upload_PC1 clears Waiting. DoEvents keeps the window
                    ' processing messages during the wait.
                    k = 600
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(10)
                        If DSContentUpDown_Waiting = False Then
                            If DSContentUpDown_Error = eError.NONE_0 Then
                                ' Bytes are stored as comma-separated decimals, so {3, 250, 0}
                                ' becomes "3,250,0". A Nothing result becomes an empty array and
                                ' therefore an empty string.
                                If IsNothing(DSContentUpDown_Data) Then ReDim DSContentUpDown_Data(-1)
                                Dim dat As String = ""
                                Dim j As Integer
                                For j = 0 To DSContentUpDown_Data.Length - 1
                                    dat = dat & DSContentUpDown_Data(j).ToString
                                    If j < DSContentUpDown_Data.Length - 1 Then dat = dat & ","
                                Next j
                                P.DSdata = dat
                            Else
                                ' An error on one port is reported and remembered, and the loop
                                ' continues with the next port.
                                MsgBox(msg("UploadDSError", "upload data storage failed on port: " & i & " " & DSContentUpDown_Error.ToString), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, cTitel)
                                Err = True
                            End If
                            Exit Do
                        End If
                        k += -1
                    Loop While k >= 0
                    ' A timeout aborts all remaining ports and skips the success message.
                    If k < 0 Then
                        MsgBox(msg("UploadDSErrorTimeout", "upload data storage failed with timeout"), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, cTitel)
                        DSContentUpDown_Busy = False
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If
                Case eIOLCommNetProfile.V_1_0_V1_1_EtherNetIP
            End Select
        Next i

        If Err = False Then MsgBox(msg("UploadDSSuccess", "upload data storage successful"), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, cTitel)
        DSContentUpDown_Busy = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Upload completion callback: it stores the error and the data, clearing Waiting last so the
    ''' polling loop finds both already set.
    ''' </summary>
    Private Sub DS_Upload_PC1(ByVal Port As UInteger, ByRef Data() As Byte, ByRef err As IOLDT_CI.CI.eError)
        DSContentUpDown_Error = err
        DSContentUpDown_Data = Data
        DSContentUpDown_Waiting = False
    End Sub

    ''' <summary>
    ''' Writes each IO-Link port's stored DSdata back to the master, or sends a Clear when DSdata is
    ''' empty. It uses the same busy guard, per-port wait and timeout as the upload.
    ''' </summary>
    Private Sub cmd_DS_Download_PC_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmd_DS_Download_PC.Click
        If DSContentUpDown_Busy = True Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        DSContentUpDown_Busy = True
        Dim Err As Boolean = False

        Dim Data() As Byte
        Dim i, k As Integer
        For i = 0 To IOLM.GetNbOfPorts() - 1

            Dim P As IOLDT_M.Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port(i)

            Select Case P.Physics.CommNetProfile
                Case eIOLCommNetProfile.Vers_1_0, eIOLCommNetProfile.Vers_1_1, eIOLCommNetProfile.Vers_1_1_2, eIOLCommNetProfile.Vers_V1_1
                    DSContentUpDown_Waiting = True
                    ' Parses DSdata back into bytes. Val reads the number before the first comma,
                    ' then the text after that comma is taken, so "3,250,0" yields {3, 250, 0}.
                    ReDim Data(-1)
                    If Not P.DSdata = "" Then
                        Dim s As String = P.DSdata
                        Do
                            ReDim Preserve Data(Data.Length)
                            Data(Data.Length - 1) = Val(s)
                            If Not InStr(s, ",") > 0 Then Exit Do
                            s = Mid(s, InStr(s, ",") + 1)
                        Loop
                        If Data.Length > 0 Then
                            IOLM.MCI.IOL_DSContentSetReq(i, Data, AddressOf DS_Download_PC1)
                        Else
                            P.DSdata = ""
                            IOLM.MCI.IOL_DSCommandReq(i, eDSCommand.Clear, AddressOf DS_Download_PC2)
                        End If
                    Else
                        IOLM.MCI.IOL_DSCommandReq(i, eDSCommand.Clear, AddressOf DS_Download_PC2)
                    End If
                    ' Same wait as the upload, ending when DS_Download_PC1 or DS_Download_PC2
                    ' clears Waiting.
                    k = 600
                    Do
                        System.Windows.Forms.Application.DoEvents()
                        System.Threading.Thread.Sleep(10)
                        If DSContentUpDown_Waiting = False Then
                            If DSContentUpDown_Error = eError.NONE_0 Then
                            Else
                                MsgBox(msg("DownloadDSError", "download data storage failed on port: " & i & " " & DSContentUpDown_Error.ToString), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly, cTitel)
                                Err = True
                            End If
                            Exit Do
                        End If
                        k += -1
                    Loop While k >= 0
                    If k < 0 Then
                        MsgBox(msg("DownloadDSTimeOut", "download data storage timeout"), MsgBoxStyle.Critical Or MsgBoxStyle.OkOnly, cTitel)
                        DSContentUpDown_Busy = False
                        Me.Cursor = System.Windows.Forms.Cursors.Default
                        Exit Sub
                    End If

                Case eIOLCommNetProfile.V_1_0_V1_1_EtherNetIP

            End Select
        Next i
        If Err = False Then MsgBox(msg("DownloadDSSuccess", "download data storage successful"), MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, cTitel)
        DSContentUpDown_Busy = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Completion of the content write: stores the error before clearing Waiting.
    ''' </summary>
    Private Sub DS_Download_PC1(ByVal Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
        DSContentUpDown_Error = err
        DSContentUpDown_Waiting = False
    End Sub

    ''' <summary>
    ''' Completion of the Clear command, handled the same way as a content write.
    ''' </summary>
    Private Sub DS_Download_PC2(ByVal Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
        DSContentUpDown_Error = err
        DSContentUpDown_Waiting = False
    End Sub

    ''' <summary>
    ''' Asks the master at the stored IP address to blink; the button is shown only for network
    ''' masters.
    ''' </summary>
    Private Sub cmd_Blink_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Blink.Click
        IOLM.LLI.LLI_MasterDiscoveryBlinkReq(IOLM.MasterInstanceData.IPAddress, Nothing)
    End Sub

    ''' <summary>
    ''' Requests an upload on the master for the port in the first selected grid row; the result
    ''' arrives in cmd_DS_Upload1.
    ''' </summary>
    Private Sub cmd_DS_Upload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_DS_Upload.Click
        Dim port_id As Integer = IOLM.IOL_Master_Port_byRow(Me.DGV_Ports.SelectedRows.Item(0).Index).id
        IOLM.MCI.IOL_DSCommandReq(port_id, eDSCommand.UpLoad, AddressOf cmd_DS_Upload1)
    End Sub

    ''' <summary>
    ''' Marshals to the UI thread, then marks the port's data storage state as NONE_0 and shows it.
    ''' </summary>
    Private Sub cmd_DS_Upload1(ByVal Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
        If Me.tb_DS_State.InvokeRequired = True Then
            Me.tb_DS_State.Invoke(New dlg_cmd_DS_Upload1(AddressOf cmd_DS_Upload1), New Object() {Port, err})
            Exit Sub
        End If

        IOLM.IOL_Master_Port(Port).DSstate = eDSState.NONE_0
        Me.tb_DS_State.Text = eDSState.NONE_0.ToString
    End Sub

    ''' <summary>
    ''' Marks the port as pending, but updates the text box only when that port is the one selected
    ''' in the grid, since the box shows the selected port.
    ''' </summary>
    Private Sub cmd_DS_Upload2(ByVal Port As UInteger)
        If Me.tb_DS_State.InvokeRequired = True Then
            Me.tb_DS_State.Invoke(New dlg_cmd_DS_Upload2(AddressOf cmd_DS_Upload2), New Object() {Port})
            Exit Sub
        End If

        IOLM.IOL_Master_Port(Port).DSstate = eDSState.DSStatePending_2
        If IOLM.IOL_Master_Port_byRow(Me.DGV_Ports.SelectedRows.Item(0).Index).id = Port Then Me.tb_DS_State.Text = eDSState.DSStatePending_2.ToString
    End Sub

    ''' <summary>
    ''' Same as the upload, with the DownLoad command and cmd_DS_Download1 as callback.
    ''' </summary>
    Private Sub cmd_DS_Download_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_DS_Download.Click
        Dim port_id As Integer = IOLM.IOL_Master_Port_byRow(Me.DGV_Ports.SelectedRows.Item(0).Index).id
        IOLM.MCI.IOL_DSCommandReq(port_id, eDSCommand.DownLoad, AddressOf cmd_DS_Download1)
    End Sub

    Private Sub cmd_DS_Download1(ByVal Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
        If Me.tb_DS_State.InvokeRequired = True Then
            Me.tb_DS_State.Invoke(New dlg_cmd_DS_Download1(AddressOf cmd_DS_Download1), New Object() {Port, err})
            Exit Sub
        End If

        IOLM.IOL_Master_Port(Port).DSstate = eDSState.NONE_0
        Me.tb_DS_State.Text = eDSState.NONE_0.ToString
    End Sub

    ''' <summary>
    ''' Like cmd_DS_Upload2: sets the pending state, shown only when the port is the selected one.
    ''' </summary>
    Private Sub cmd_DS_Download2(ByVal Port As UInteger)
        If Me.tb_DS_State.InvokeRequired = True Then
            Me.tb_DS_State.Invoke(New dlg_cmd_DS_Download2(AddressOf cmd_DS_Download2), New Object() {Port})
            Exit Sub
        End If

        IOLM.IOL_Master_Port(Port).DSstate = eDSState.DSStatePending_2
        If IOLM.IOL_Master_Port_byRow(Me.DGV_Ports.SelectedRows.Item(0).Index).id = Port Then Me.tb_DS_State.Text = eDSState.DSStatePending_2.ToString
    End Sub

End Class
