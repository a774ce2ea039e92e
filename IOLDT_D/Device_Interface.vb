Imports IOLDT_DC

'---------------------------------------------------------------------------------------------------------------
' Ein Gerät an einem Master-Port aus Sicht der Geräteansichten: Gerätetyp, Parameter- und Prozessdaten-Instanzen,
' Kommunikation über DCI
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class Device_Interface

    Public Enum eUserRole
        Observer = 0
        Maintenance = 1
        Specialist = 2
    End Enum

    ''' <summary>
    ''' onChangedValue writes each edited value at once; Online also reads all values back after a
    ''' change that modifies other variables; Offline only keeps them.
    ''' </summary>
    Public Enum eWriteMode
        Offline = 0
        Online = 1
        onChangedValue = 2
    End Enum

    Public Enum ePDAccess
        Offline = 0
        Online_read = 1
        Online_ReadWrite = 2
    End Enum

    ''' <summary>
    ''' Where the device sits: the project master, its address (CommRef) and config state, the port.
    ''' </summary>
    Public Class clsMyMaster
        Public ProjectId As String
        Public CommRef As String
        Public MasterName As String
        Public PortName As String
        Public PinName As String
        Public PortId As Integer
        Public MasterConfigStatus As Byte = 0

        Public Sub New(ByVal ProjectId As String, ByVal CommRef As String, ByVal MasterName As String, ByVal PortName As String, ByVal PinName As String, ByVal PortId As Integer)
            Me.ProjectId = ProjectId
            Me.CommRef = CommRef
            Me.MasterName = MasterName
            Me.PortName = PortName
            Me.PinName = PinName
            Me.PortId = PortId
        End Sub
    End Class

    ''' <summary>
    ''' A device known only by its identity (no device description in the catalog); its name carries the
    ''' "unknown" marker by which the master view offers Import IODD.
    ''' </summary>
    Public Class clsGenericDevice
        Public vendorId As Integer = 0
        Public deviceId As Integer = 0
        Public revisionId As Integer = 0
        Public productId As String = ""

        Public Function GetGenericName() As String
            Dim Name As String = IOLDT_C.modCommon.msg("Unknown", "unknown") & ": VendorID 0x" & IOLDT_C.modCommon.HEX4(CULng(vendorId)) & " DeviceID 0x" & IOLDT_C.modCommon.HEX6(deviceId)
            If productId <> "" Then Name &= " (" & productId & ")"
            Return Name
        End Function
    End Class

    ''' <summary>
    ''' Collapsed rows of each menu of the device view.
    ''' </summary>
    Public Class clsMenuCollapseStates
        Public ProcessData() As Integer = {}
        Public Identification() As Integer = {}
        Public Observation() As Integer = {}
        Public Parameter() As Integer = {}
        Public Diagnosis() As Integer = {}
    End Class

    Public MustOverride ReadOnly Property DCI() As Device_Comm_Interface
    Public MustOverride ReadOnly Property DeviceType() As clsDeviceType
    Public MustOverride ReadOnly Property GenericDevice() As clsGenericDevice
    Public MustOverride Property Language() As String
    Public MustOverride Property ActivePDIndex() As Integer
    Public MustOverride Property MenuCollapseStates() As clsMenuCollapseStates
    Public MustOverride Property PDAccess() As ePDAccess
    Public MustOverride Property WriteMode() As eWriteMode
    Public MustOverride ReadOnly Property MyMaster() As clsMyMaster
    ''' <summary>Data interfaces for a device GUI plug-in; Nothing, since no plug-in is loaded.</summary>
    Public MustOverride ReadOnly Property IODI() As IOLDT_IODI.IO_LinkDataInterface
    Public MustOverride ReadOnly Property IODI_direct() As IOLDT_IODI.IO_LinkDataInterface
    Public MustOverride ReadOnly Property StdEventCollection() As clsDeviceType.clsEvent()
    ''' <summary>IO-Link events of the port, queued by the master view (thread safe).</summary>
    Public MustOverride ReadOnly Property EventQueue() As Queue
    Public MustOverride ReadOnly Property VariableInstance(ByVal index As Integer) As clsInstance
    Public MustOverride ReadOnly Property Instance(ByVal index As Integer, ByVal varType As clsDeviceType.eVarType) As clsInstance
    Public MustOverride ReadOnly Property ProcessDataInputInstance() As clsInstance
    Public MustOverride ReadOnly Property ProcessDataOutputInstance() As clsInstance
    Public MustOverride ReadOnly Property VariantName() As String
    Public MustOverride ReadOnly Property VariantDescription() As String
    Public MustOverride ReadOnly Property VariantPicture() As Image
    Public MustOverride ReadOnly Property VariantConnection() As clsDeviceType.clsConnection
    Public MustOverride Sub Upload()
    Public MustOverride Function WriteChanged() As clsUpDownload.eErr
    Public MustOverride Function GetErrorText(ByVal IOL_ErrorCode As UInteger) As String
End Class
