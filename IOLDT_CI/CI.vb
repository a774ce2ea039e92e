'---------------------------------------------------------------------------------------------------------------
' Communication Interface: die Dienste eines IO-Link-Masters (IOLM.MCI), von einem Treiber implementiert.
' Jede Anfrage antwortet über ihren Callback, in der Regel aus dem Thread des Treibers.
' Port 255 in den Prozessdaten-Anfragen meint alle Ports; die Antwort ist dann nach Port-Id indiziert.
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class CI

#Region "Enums"
    Public Enum eError
        NoError = 0
        NO_ERROR = 0
        NONE_0 = 0
        noerr = 0
        NotConnected = 1
        Timeout = 2
        PortError = 3
    End Enum

    ''' <summary>
    ''' Port modes. The other names of a mode share its value. ToString must give the names of the
    ''' master description's IOFunctions (IOLINK_OP, SIO_INPUT ...): Mono finds a shared value by a
    ''' binary search over the names sorted by value, so each of those names stands where that
    ''' search lands in its group. Keep the order when adding a name.
    ''' </summary>
    Public Enum eConfiguredMode
        NO_CONFIG = 0
        IOLINK = 1
        IO_Link = 1
        IOL_AUTOSTART = 1
        IOL_DS = 1
        IOL_NO_DS = 1
        IOL_UNKNOWN = 1
        SM_DI = 1
        SM_DO = 1
        IOLINK_OP = 1
        iolInput = 1
        iolOutput = 1
        iolHandlerRdy_V10 = 1
        uniqueDeviceIdent = 1
        IOLINK_PO = 2
        IO_Link_Standby = 2
        IOLINK_PO_FALLBACK = 3
        IOLINK_FALLBACK = 4
        DIGITAL_INPUT_PNP = 5
        DIGITAL_INPUT_NPN = 5
        SIO_INPUT = 5
        DI_C_Q = 5
        DI_CQ_PNP_SP1_2 = 5
        DI_CQ_NPN_SP1_2 = 5
        DI_CQ_PNP_SP3_4 = 5
        DI_CQ_NPN_SP3_4 = 5
        DIGITAL_OUTPUT_PNP = 6
        DIGITAL_OUTPUT_NPN = 6
        DO_C_Q = 6
        DO_PNP_SP3_4 = 6
        SIO_OUTPUT = 6
        SIO = 7
        SIO_INOUT = 7
        NC = 8
        DeactivatedSIO = 8
        DEACTIVATED = 9
        Disabled = 9
        SIO_INPUT_Q = 10
        SIO_LEVEL_Q = 11
        SYNCHRO_PULSE = 12
        SYNCHRO_SWITCHING_SIGNAL = 13
    End Enum

    Public Enum eModeDetails
        NORMAL = 0
        INVERT = 1
        DIAG = 2
        P = 3
        N = 4
    End Enum

    ''' <summary>
    ''' DISABLED stands last of its value so that ToString gives it (see eConfiguredMode).
    ''' </summary>
    Public Enum eDSConfigure
        InactivateDataStorage = 0
        reset = 0
        UNVALIDATED = 0
        DISABLED = 0
        UPLOAD_Notify = 1
        UPLOAD = 2
        DOWNLOAD = 3
    End Enum

    Public Enum eDSState
        NONE_0 = 0
        IDLE_1_1 = 1
        DSStatePending_2 = 2
        DOWNLOADING = 3
        OFFLINE = 4
        inactive = 5
    End Enum

    Public Enum eDSCommand
        Clear = 0
        ClearDataStorage = 0
        UpLoad = 1
        DownLoad = 2
    End Enum

    Public Enum eDeviceConnected
        NotConnected = 0
        NoDevice = 0
        NO_DEVICE_CONNECTED = 0
        Connected = 1
        yes = 1
        ConnectedCorrect = 1
        type3WithPD = 1
        type2NoCOMMNoPD = 2
        ConnectedIncorrect = 3
        ConnectedWrongDevice = 4
        SwitchedOff = 5
        NoMaster = 6
        Offline = 7
        unknown = &HFF
    End Enum

    ''' <summary>
    ''' Communication state of a port as the device controls test it: ESTABCOM is a device in
    ''' operation with process data, COMREADY one that communicates without.
    ''' </summary>
    Public Enum eCommState
        NotConnected = 0
        ESTABCOM = 1
        COMREADY = 2
    End Enum

    Public Enum eEventType
        Unknown = 0
        Notification = 1
        Warning = 2
        [Error] = 3
    End Enum

    Public Enum eEventMode
        Unknown = 0
        single_shot = 1
        disappears = 2
        ERROR_DISAPPEARS = 2
        appears = 3
        ERROR_APPEARS = 3
    End Enum

    Public Enum eEventInstance
        Unknown = 0
        Application = 4
    End Enum

    Public Enum eInspectionLevel
        none = 0
        NO_CHECK = 0
        NoCheck = 0
        compatibility = 1
        TYPE_COMP = 1
        identical = 2
        IDENT_COMP = 2
    End Enum

    ''' <summary>
    ''' Master config state: bit 1 PLC connected, 2 not initialised, 4 initialisation in progress,
    ''' 8 configuration tool connected, 16 PLC connection rejected; 0 is the state without a tool.
    ''' </summary>
    Public Enum eMCS As Byte
        WORKZERO = 0
        NotInitialized = 2
        InitializationInProgress = 4
        ToolConnected = 8
    End Enum

    Public Enum eCommand
        IOL_CMD_DEVICEOPERATE = 1
    End Enum
#End Region

#Region "Klassen"
    Public Class clsProcessData
        Public Port As UInt32
        Public data() As Byte = {}
        Public PDvalid As Boolean = False
    End Class

    Public Class clsEvent
        Public EventCode As UInt16
        Public Type As eEventType = eEventType.Unknown
        Public Mode As eEventMode = eEventMode.Unknown
        Public Instance As eEventInstance = eEventInstance.Unknown
        ''' <summary>True for an event of the master itself (port events such as device lost).</summary>
        Public LocalGenerated As Boolean = False
        Public appeared As DateTime = DateTime.Now
        Public PDValid As Boolean = False
    End Class

    Public Class clsPortMode
        Public PortMode As eConfiguredMode = eConfiguredMode.NO_CONFIG
        Public PortModeDetails As Byte = 0
        Public DeviceConnected As eDeviceConnected = eDeviceConnected.NotConnected
        Public VendorID As Integer = 0
        Public DeviceID As Integer = 0
        Public RevisionID As Byte = 0
        Public SerialNumber As String = ""
        Public NbOfInputData As Integer = 0
        Public NbOfOutputData As Integer = 0

        ''' <summary>
        ''' An IO-Link cycle time byte in ms: time base in bits 7-6 (0.1 ms, 6.4 ms + 0.4 ms, 32 ms + 1.6 ms),
        ''' multiplier in bits 5-0.
        ''' </summary>
        Public Function GetCycleTime(ByVal Code As Byte) As Double
            Dim m As Integer = Code And &H3F
            Select Case Code >> 6
                Case 0 : Return Math.Round(m * 0.1, 1)
                Case 1 : Return Math.Round(6.4 + m * 0.4, 1)
                Case 2 : Return Math.Round(32 + m * 1.6, 1)
                Case Else : Return 0
            End Select
        End Function
    End Class
#End Region

#Region "Callbacks"
    Public Delegate Sub dlg_IOL_Connect(ByRef err As eError)
    Public Delegate Sub dlg_IOL_Event(ByVal Port As UInt32, ByRef evt As clsEvent)
    Public Delegate Sub dlg_IOL_MCS(ByRef MCS As Byte)
    Public Delegate Sub dlg_IOL_LinkLost()
    Public Delegate Sub dlg_IOL_Result(ByVal Port As UInt32, ByRef err As eError)
    Public Delegate Sub dlg_IOL_GetMode(ByVal Port As UInt32, ByRef PortMode As clsPortMode, ByRef err As eError)
    Public Delegate Sub dlg_IOL_Read(ByVal Port As UInt32, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UShort, ByRef err As eError)
    Public Delegate Sub dlg_IOL_Write(ByVal Port As UInt32, ByVal Index As Integer, ByVal subindex As Integer, ByRef IOL_ErrorCode As UShort, ByRef err As eError)
    Public Delegate Sub dlg_IOL_ProcessData(ByRef ProcessData() As clsProcessData, ByRef err As eError)
    Public Delegate Sub dlg_IOL_DSContent(ByVal Port As UInt32, ByRef Data() As Byte, ByRef err As eError)
    Public Delegate Sub dlg_IOL_SetCommand(ByVal Port As UInt32, ByVal err As eError)
#End Region

#Region "Dienste"
    ''' <summary>Connects to the master that CommRef (its address) names.</summary>
    Public MustOverride Sub IOL_ConnectReq(ByVal CommRef As String, ByVal Callback As dlg_IOL_Connect)
    Public MustOverride Sub IOL_DisconnectReq()
    Public MustOverride Function IOL_IsConnected() As Boolean
    Public MustOverride Sub IOL_EventRegister(ByVal Callback As dlg_IOL_Event)
    ''' <summary>Master config state indications and the loss of the link.</summary>
    Public MustOverride Sub IOL_MCSRegister(ByVal Callback As dlg_IOL_MCS, ByVal LinkLost As dlg_IOL_LinkLost)
    Public MustOverride Sub IOL_GetModeReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_GetMode)
    Public MustOverride Sub IOL_SetModeReq(ByVal Port As UInt32, ByVal PortMode As clsPortMode, ByVal Callback As dlg_IOL_Result)
    Public MustOverride Sub IOL_ReadReq(ByVal Port As UInt32, ByVal Index As Integer, ByVal Subindex As Integer, ByVal Callback As dlg_IOL_Read)
    Public MustOverride Sub IOL_WriteReq(ByVal Port As UInt32, ByVal Index As Integer, ByVal Subindex As Integer, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Write)
    Public MustOverride Sub IOL_ReadProcessDataInputsReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_ProcessData)
    Public MustOverride Sub IOL_ReadProcessDataOutputsReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_ProcessData)
    Public MustOverride Sub IOL_WriteProcessDataOutputsReq(ByVal Port As UInt32, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Result)
    Public MustOverride Sub IOL_DSContentGetReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_DSContent)
    Public MustOverride Sub IOL_DSContentSetReq(ByVal Port As UInt32, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Result)
    Public MustOverride Sub IOL_DSCommandReq(ByVal Port As UInt32, ByVal Command As eDSCommand, ByVal Callback As dlg_IOL_Result)
    Public MustOverride Sub IOL_SetCommandReq(ByVal Port As UInt32, ByVal Command As eCommand, ByVal Parameter As Integer, ByVal Callback As dlg_IOL_SetCommand)
#End Region
End Class
