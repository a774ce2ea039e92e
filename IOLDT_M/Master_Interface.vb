Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_IODI.iIODI
Imports IOLDT_MC

''' <summary>
''' Bits of MasterConfigState as the master view names them (see CI.eMCS).
''' </summary>
Public Enum Master
    NotInitialized = CI.eMCS.NotInitialized
    InitializationInProgress = CI.eMCS.InitializationInProgress
End Enum

'---------------------------------------------------------------------------------------------------------------
' Ein Projekt-Master: Mastertyp, Ports mit ihrer Konfiguration und ihren Geräten, Treiber (MCI, LLI)
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class Master_Interface

    Public Enum eGoOnlineResult
        success = 0
        NoMasterAssigned = 1
        ConnectionFailed = 2
        CancelledByUser = 3
        restarted = 4
        CheckMasterConnected = 5
    End Enum

    ''' <summary>The user's choice in the check of the devices; No until a button is pressed.</summary>
    Public Enum eTakeOver
        NotDefined_0 = 0
        No = 0
        Yes = 1
        Cancel = 2
    End Enum

    Public Delegate Sub dlg_Device_GUI_open(ByRef D As Device_Interface, ByVal UserRole As Device_Interface.eUserRole)
    Public Delegate Sub dlg_Device_GUI_show()
    Public Delegate Sub dlg_Device_GUI_Close(ByRef D As Device_Interface)
    Public Delegate Sub dlg_GUI_changed()
    Public Delegate Sub dlg_ImportIODD(ByVal VendorID As Integer, ByVal DeviceID As Integer, ByVal RevisionID As eIOLRevision)

    ''' <summary>
    ''' What the project knows of the master it stands for; CommRef is the address the driver connects to.
    ''' </summary>
    Public Class clsMasterInstanceData
        Public ProjectId As String = ""
        Public CommRef As String = ""
        Public IPAddress As String = ""
        Public SubnetMask As String = ""
        Public MACAddress As String = ""
        Public NameOfStation As String = ""
        Public UniqueDeviceIdentifier As String = ""
        Public SerialNumber As String = ""
        Public RevisionFirmware As String = ""
        Public RevisionIOLStack As String = ""
    End Class

    ''' <summary>
    ''' A port: where it sits (module, port, pin, physics), its configuration and its device.
    ''' </summary>
    Public Class clsIOL_Master_Port
        Public id As Integer
        Public ModuleName As String = ""
        Public PortName As String = ""
        Public PinName As String = ""
        Public Physics As New clsMasterType.clsPhysics
        Public PortMode As CI.eConfiguredMode = CI.eConfiguredMode.IOLINK_OP
        Public PortModeDetails As Byte = 0
        Public Device As Device_Interface = Nothing
        Public DeviceConnected As CI.eDeviceConnected = CI.eDeviceConnected.NotConnected
        Public ConfiguredVendorID As Integer = 0
        Public ConfiguredDeviceID As Integer = 0
        Public ConfiguredRevisionID As eIOLRevision = eIOLRevision.V1_1
        Public ConfiguredSerialNumber As String = ""
        Public ProductId As String = ""
        Public SelectedVariantIndex As Integer = 0
        Public InspectionLevel As Integer = 0
        Public DSconfigure As CI.eDSConfigure = CI.eDSConfigure.DISABLED
        Public DSstate As CI.eDSState = CI.eDSState.NONE_0
        ''' <summary>Data storage content kept in the project, as hex bytes.</summary>
        Public DSdata As String = ""
        Public NbOfInputData As Integer = 0
        Public NbOfOutputData As Integer = 0
        Public ValueSIOOut As Boolean = False
        ''' <summary>Wireless ports: the paired device's unique ID and its slot address.</summary>
        Public UniqueId As UInteger = 0
        Public SA As Byte = 0
        ''' <summary>Serial number the master reports for the device on the port.</summary>
        Public SerialNumber As String = ""

        Public ReadOnly Property DeviceDescription() As String
            Get
                If IsNothing(Device) OrElse IsNothing(Device.DeviceType) Then Return ""
                Return Device.VariantDescription
            End Get
        End Property

        ''' <summary>
        ''' The device's name: its variant, the generic name of an unknown device, else "".
        ''' </summary>
        Public ReadOnly Property DeviceName() As String
            Get
                If IsNothing(Device) Then Return ""
                If Not IsNothing(Device.DeviceType) Then Return Device.VariantName
                If Not IsNothing(Device.GenericDevice) Then Return Device.GenericDevice.GetGenericName
                Return ""
            End Get
        End Property
    End Class

    Public MustOverride ReadOnly Property MasterType() As clsMasterType
    Public MustOverride ReadOnly Property MasterInstanceData() As clsMasterInstanceData
    Public MustOverride ReadOnly Property MCI() As CI
    Public MustOverride ReadOnly Property LLI() As CI_LLI
    Public MustOverride Property MasterConfigState() As Byte
    Public MustOverride Function GetNbOfPorts() As Integer
    Public MustOverride Function IOL_Master_Port(ByVal id As Integer) As clsIOL_Master_Port
    Public MustOverride Function IOL_Master_Port_byRow(ByVal row As Integer) As clsIOL_Master_Port
End Class
