' Opens the master user control and takes it online. Open stores the caller's interfaces,
' delegates and settings, fills the data storage combo boxes, applies language texts, then runs
' InitConfig and DisplayControl; reOpen repeats only the last three steps. GoOnline hands the
' connection to clsMasterGoOnline, whose callbacks (GoOnline1, MCS_Indication, SetCursor) may
' arrive off the UI thread and re-invoke themselves on it. The MasterConfigState bits decide what
' process data access each port's device gets and whether digital input ports have their outputs
' zeroed. After a successful connect, TimerSIO polls process data, counting its pending read
' requests in TimerSIOSema.
Imports IOLDT_IODI
Imports IOLDT_D
Imports IOLDT_M
Imports IOLDT_P
Imports IOLDT_C
Imports IOLDT_DC
Imports IOLDT_CI
Imports IOLDT_MC

Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl

#Region "Global Variables"
    ''' <summary>
    ''' Must run before GoOnline or reOpen, because it is the only place that assigns IOLM, the
    ''' catalogs and the device GUI delegates used later.
    ''' </summary>
    Public Sub Open(ByRef pIOLM As Master_Interface, ByRef pMCtg_BL As MasterCatalogBLInterface, ByRef pDCtg_BL As DeviceCatalogBLInterface, ByRef pGUI_Device_Open As Master_Interface.dlg_Device_GUI_open, ByRef pGUI_Device_Show As Master_Interface.dlg_Device_GUI_show, ByRef pGUI_Device_Close As Master_Interface.dlg_Device_GUI_Close, ByRef pGUI_changed As Master_Interface.dlg_GUI_changed, ByRef pdlgImportIODD As Master_Interface.dlg_ImportIODD, ByVal FixedConfiguration As Boolean, ByVal UserRole As Device_Interface.eUserRole, ByVal Language As String, ByVal IODDLanguage As String, ByRef Project As clsProject) 'Open UserControl
        vUserRole = UserRole
        vLanguage = Language
        vIODDLanguage = IODDLanguage
        vProject = Project
        vFixedConfiguration = FixedConfiguration
        ' The driver's callbacks test the hidden tb_DS_State for InvokeRequired, which Mono answers
        ' with False while the control has no handle.
        Dim DSStateHandle As IntPtr = tb_DS_State.Handle

        IOLM = pIOLM
        MCtg_BL = pMCtg_BL
        DCtg_BL = pDCtg_BL
        GUI_Device_Open = pGUI_Device_Open
        GUI_Device_Show = pGUI_Device_Show
        GUI_Device_Close = pGUI_Device_Close
        GUI_Device_Changed = pGUI_changed
        dlgImportIODD = pdlgImportIODD

        ' The combo boxes are refilled before any configuration is shown, so InitConfig starts
        ' from the NO_CHECK and DISABLED defaults.
        Init_CB_DataStorage_InspectionLevel()
        SetMasterUI()

        LanguageChanged()
        InitConfig()
        DisplayControl()

        ' Tooltips are set after InitConfig and DisplayControl, so they show the text those calls
        ' leave in the fields; reOpen does not refresh them.
        TT.SetToolTip(tb_ProductID, tb_ProductID.Text)
        TT.SetToolTip(tb_Serialnumber, tb_Serialnumber.Text)
        TT.SetToolTip(lbl_DS_PC_Transfer, ShowDataStorageContent())
    End Sub

    ''' <summary>
    ''' Only language and user role change here; interfaces, project and combo box contents from
    ''' Open are kept.
    ''' </summary>
    Public Sub reOpen(ByVal Language As String, ByVal userRole As Device_Interface.eUserRole) 'Reopen UserControl after language change or editing mode
        vLanguage = Language
        vUserRole = userRole

        LanguageChanged()
        InitConfig()
        DisplayControl()
    End Sub

    Private Sub Init_CB_DataStorage_InspectionLevel()
        ' doNothing stays True for the whole refill and is reset at the end, so code that checks
        ' it can tell these text changes from user input.
        doNothing = True
        cb_InspectionLevel.Items.Clear()
        cb_InspectionLevel.Items.Add(CI.eInspectionLevel.NO_CHECK.ToString)
        cb_InspectionLevel.Items.Add(CI.eInspectionLevel.TYPE_COMP.ToString)
        cb_InspectionLevel.Items.Add(CI.eInspectionLevel.IDENT_COMP.ToString)
        ' Each default is written to both the combo box and its matching text box so the two views
        ' agree.
        cb_InspectionLevel.Text = CI.eInspectionLevel.NO_CHECK.ToString
        tb_InspectionLevel.Text = CI.eInspectionLevel.NO_CHECK.ToString
        cb_DS_Mode.Items.Clear()
        cb_DS_Mode.Items.Add(CI.eDSConfigure.DISABLED.ToString)
        cb_DS_Mode.Items.Add(CI.eDSConfigure.UPLOAD_Notify.ToString)
        cb_DS_Mode.Items.Add(CI.eDSConfigure.UPLOAD.ToString)
        cb_DS_Mode.Items.Add(CI.eDSConfigure.DOWNLOAD.ToString)
        cb_DS_Mode.Text = CI.eDSConfigure.DISABLED.ToString
        tb_DS_Mode.Text = CI.eDSConfigure.DISABLED.ToString
        doNothing = False
    End Sub

    Public Sub LanguageChanged() 'Set displaytext according to chosen language
        Texts.SetLanguage(Me)
        Texts.SetLanguageCMS(Me, CMS_DGV_Ports_Device)
    End Sub
#End Region

#Region "GoOnline & GoOffline"
    ''' <summary>
    ''' The wait cursor set here is cleared either by GoOnline1 or through the SetCursor callback
    ''' given to clsMasterGoOnline.
    ''' </summary>
    Public Sub GoOnline() 'Connect to Master
        cmd_CheckConfig_active = False
        Dim MasterGoOnline As clsMasterGoOnline = New clsMasterGoOnline(IOLM, AddressOf msg, AddressOf SetCursor) 'New Instance of clsMasterGoOnline.vb

        Me.Cursor = Cursors.WaitCursor
        MasterGoOnline.GoOnline(AddressOf GoOnline1, AddressOf GoOffline1, AddressOf MCS_Indication)

    End Sub

    Private Sub SetCursor(ByVal WaitCursor As Boolean)
        ' When called off the UI thread, the method wraps itself in a D_SetCursor delegate and
        ' runs again through Invoke with the same argument.
        If Me.InvokeRequired = True Then
            Dim d As New D_SetCursor(AddressOf SetCursor)
            Me.Invoke(d, New Object() {WaitCursor})
        Else
            If WaitCursor = True Then
                Me.Cursor = Cursors.WaitCursor
            Else
                Me.Cursor = Cursors.Default
            End If
        End If
    End Sub

    Public Sub GoOnline1(ByVal Result As Master_Interface.eGoOnlineResult)

        ' The check uses tb_DS_State rather than Me; the same Result is passed when the call is
        ' re-invoked on the UI thread.
        If tb_DS_State.InvokeRequired = True Then
            Dim d As New dlg_GoOnline1(AddressOf GoOnline1)
            tb_DS_State.Invoke(d, New Object() {Result})
        Else
            Me.Cursor = Cursors.Default
            Select Case Result
                ' NoMasterAssigned only shows a message. ConnectionFailed and CancelledByUser go
                ' offline, restarted does nothing, and CheckMasterConnected forces WORKZERO before
                ' going offline.
                Case Master_Interface.eGoOnlineResult.NoMasterAssigned
                    MsgBox(msg("NoMasterAssigned", "no master assigned"), MsgBoxStyle.Information, cTitel)
                Case Master_Interface.eGoOnlineResult.ConnectionFailed
                    MsgBox(msg("ConnectionFailed", "connection failed"), MsgBoxStyle.Exclamation, cTitel)
                    GoOffline()
                Case Master_Interface.eGoOnlineResult.CancelledByUser
                    GoOffline()
                Case Master_Interface.eGoOnlineResult.success
                    InitConfig()
                    IOLM.MCI.IOL_EventRegister(AddressOf IOL_EventHandler)
                    ' Every port row whose device has a DCI is told the connection is up.
                    For i = 0 To IOLM.GetNbOfPorts - 1
                        If Not IsNothing(IOLM.IOL_Master_Port_byRow(i).Device) Then
                            If Not IsNothing(IOLM.IOL_Master_Port_byRow(i).Device.DCI) Then
                                Call IOLM.IOL_Master_Port_byRow(i).Device.DCI.CommStateChanged(CI.eDeviceConnected.Connected)
                            End If
                        End If
                    Next
                    ' Polling starts only after a successful connect, with a 200 ms tick.
                    TimerSIO.Interval = 200
                    TimerSIO.Enabled = True
                Case Master_Interface.eGoOnlineResult.restarted
                Case Master_Interface.eGoOnlineResult.CheckMasterConnected
                    MsgBox(msg("CheckMasterConnected", "please check if master is connected"), MsgBoxStyle.Exclamation, cTitel)
                    IOLM.MasterConfigState = CI.eMCS.WORKZERO
                    GoOffline()
            End Select
            ' Runs for every result, so after a failure that left WORKZERO, each device is set to
            ' offline access.
            DistributePDAccess()

            ' Both sides of And are always evaluated. Example: state 9 passes because 9 And 8 = 8,
            ' state 0 passes, and state 1 fails.
            If IOLM.MCI.IOL_IsConnected = True And ((IOLM.MasterConfigState And 8) > 0 Or IOLM.MasterConfigState = 0) Then
                'clear output PD of digital port with input
                For port = 0 To IOLM.GetNbOfPorts - 1
                    ' Ports in these modes get an all-zero output buffer. For example,
                    ' NbOfOutputData = 2 gives PD_Out(1), which is two zero bytes, and 0 gives an
                    ' empty array.
                    If IOLM.IOL_Master_Port(port).PortMode = CI.eConfiguredMode.DI_CQ_PNP_SP1_2 Or _
                       IOLM.IOL_Master_Port(port).PortMode = CI.eConfiguredMode.DI_CQ_NPN_SP1_2 Or _
                       IOLM.IOL_Master_Port(port).PortMode = CI.eConfiguredMode.DI_CQ_PNP_SP3_4 Or _
                       IOLM.IOL_Master_Port(port).PortMode = CI.eConfiguredMode.DI_CQ_NPN_SP3_4 Or _
                       IOLM.IOL_Master_Port(port).PortMode = CI.eConfiguredMode.DO_PNP_SP3_4 Then

                        Dim PD_Out(IOLM.IOL_Master_Port(port).NbOfOutputData - 1) As Byte
                        Call IOLM.MCI.IOL_WriteProcessDataOutputsReq(port, PD_Out, AddressOf GoOnline2)
                    End If
                Next
            End If
            DisplayControl()
        End If
    End Sub

    ''' <summary>
    ''' Completion callback for the output writes above; its error value is ignored.
    ''' </summary>
    Private Sub GoOnline2(ByVal Port As UInt32, ByRef err As CI.eError)
    End Sub

    Private Sub MCS_Indication(ByRef MCS As Byte)
        If Me.InvokeRequired = True Then
            Dim d As New dlg_MCS_Indication(AddressOf MCS_Indication)
            Me.Invoke(d, New Object() {MCS})
        Else
            ' Bit 16 means a PLC connection was rejected; going offline only happens if the user
            ' answers Yes.
            If (MCS And 16) <> 0 Then 'PLC tried to connect and was rejected
                If MsgBox(msg("MCSPLCrejected", "The PLC tries to connect to the master and was rejected. You have to go offline to enable the PLC connection to the master. Do you want to go offline?"), MsgBoxStyle.YesNo, cTitel) = MsgBoxResult.Yes Then
                    IOLM.MasterConfigState = CI.eMCS.WORKZERO
                    GoOffline()
                End If
            End If

            ' If bit 1 or bit 2 is set, the control goes offline without asking. Example: MCS = 2
            ' goes offline here, and then, because 2 And 1 = 0, the check below stores 2 over
            ' WORKZERO; MCS = 1 leaves WORKZERO in place.
            If (MCS And 3) <> 0 Then 'PLC is connected to master or controlling master
                IOLM.MasterConfigState = CI.eMCS.WORKZERO
                GoOffline()
                MsgBox(msg("MCSPLCconnected", "The PLC connected to the master and took over control. The connection was closed. You can go online again."), MsgBoxStyle.Exclamation, cTitel)
            End If

            If (MCS And 1) = 0 Then
                IOLM.MasterConfigState = MCS
                DisplayControl()
            End If
        End If
    End Sub
    ''' <summary>
    ''' WORKZERO gives offline access, bit 1 gives read-only, and any other state gives read-write.
    ''' The same value goes to every port that has a device.
    ''' </summary>
    Private Sub DistributePDAccess()
        Dim PD As Device_Interface.ePDAccess 'Write PD-Access enable/disable to Device Instance
        If IOLM.MasterConfigState = CI.eMCS.WORKZERO Then
            PD = Device_Interface.ePDAccess.Offline
        ElseIf (IOLM.MasterConfigState And 1) > 0 Then
            PD = Device_Interface.ePDAccess.Online_read
        Else
            PD = Device_Interface.ePDAccess.Online_ReadWrite
        End If

        For i = 0 To IOLM.GetNbOfPorts - 1
            If Not IsNothing(IOLM.IOL_Master_Port(i).Device) Then IOLM.IOL_Master_Port(i).Device.PDAccess = PD
        Next
    End Sub

#End Region

#Region "Timer for all OD- and PD-Connections"
    Private Sub TimerSIO_Tick(sender As Object, e As EventArgs) Handles TimerSIO.Tick
        ' The counter is reset on each tick before any request is counted.
        TimerSIOSema = 0 'Semafor for Input and Output PD
        Dim InputSIO = False
        Dim OutputSIO = False

        ' The scan stops at the first port in one of these modes, so one match is enough to set
        ' the flag.
        For port = 0 To IOLM.GetNbOfPorts - 1 'CI.IOL_ReadProcessDataInput-Connections
            Select Case IOLM.IOL_Master_Port(port).PortMode
                Case CI.eConfiguredMode.SIO, CI.eConfiguredMode.DI_C_Q, CI.eConfiguredMode.DI_CQ_NPN_SP3_4
                    InputSIO = True
                    Exit For
            End Select
        Next

        For port = 0 To IOLM.GetNbOfPorts - 1 'CI.IOL_ReadProcessDataOutput-Connections
            Select Case IOLM.IOL_Master_Port(port).PortMode
                Case CI.eConfiguredMode.SIO, CI.eConfiguredMode.DO_C_Q
                    OutputSIO = True
                    Exit For
            End Select
        Next

        ' Because = binds tighter than Or, this reads as InputSIO Or OutputSIO. If no port
        ' matched, the timer keeps running and nothing is sent.
        If InputSIO Or OutputSIO = True Then
            ' The timer is stopped before each request, so it fires no further ticks until
            ' something enables it again. Example: a single DO_C_Q port issues both the input and
            ' the output read, and TimerSIOSema ends at 2.
            TimerSIO.Enabled = False
            TimerSIOSema = TimerSIOSema + 1
            IOLM.MCI.IOL_ReadProcessDataInputsReq(255, AddressOf TimerSIO_Tick1)
        End If

        If OutputSIO = True Then
            TimerSIO.Enabled = False
            TimerSIOSema = TimerSIOSema + 1
            IOLM.MCI.IOL_ReadProcessDataOutputsReq(255, AddressOf TimerSIO_Tick2)
        End If
    End Sub
#End Region

End Class
