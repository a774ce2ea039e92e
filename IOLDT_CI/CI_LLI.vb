'---------------------------------------------------------------------------------------------------------------
' Low Level Interface: Master-Discovery, Blinken und Netzwerkparameter, von einem Treiber implementiert
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class CI_LLI

    Public Enum eOutOfDate
        Unknown = 0
        [False] = 1
        [True] = 2
        UpdateRequired = 3
        NoMasterFound = 4
        NoDriver = 5
        NotSupported = 6
    End Enum

    Public Class clsMasterDiscoveryGet
        Public VendorID As Integer = 0
        Public DeviceID As Integer = 0
        Public IPAddress As String = ""
        Public SubnetMask As String = ""
        Public MACAddress As String = ""
        Public NameOfStation As String = ""
        Public UniqueDeviceIdentifier As String = ""
        Public SerialNumber As String = ""
        ''' <summary>Firmware revision.</summary>
        Public Version As String = ""
        Public IOStackRevision As String = ""
        Public ProductName As String = ""
        ''' <summary>USB masters: their port and device identifier.</summary>
        Public COMPort As String = ""
        Public USB_DeviceId As String = ""
        Public MasterConfigStatus As Byte = 0
        Public FW_OutOfDate As eOutOfDate = eOutOfDate.Unknown
        ''' <summary>The master answered the discovery but gave no further information.</summary>
        Public noMasterInfo As Boolean = False
    End Class

    Public Class clsMasterDiscoveryList
        Public MasterDiscoveryGet() As clsMasterDiscoveryGet = {}
    End Class

    Public Class clsMasterDiscoverySet
        Public DHCPenabled As Boolean = False
        Public MACAddress As String = ""
        Public IPAddress As String = ""
        Public NetworkMask As String = ""
        Public NetworkName As String = ""
        Public WriteNetworkName As Boolean = False
    End Class

    Public Delegate Sub dlg_MasterDiscoveryGet(ByVal df As clsMasterDiscoveryList)
    Public Delegate Sub dlg_MasterDiscoveryBlink(ByVal CommRef As String, ByRef err As CI.eError)
    Public Delegate Sub dlg_MasterDiscoverySet(ByVal CommRef As String, ByRef err As CI.eError)

    ''' <summary>
    ''' Appends the masters that answer at IPAddress ("255.255.255.255" all, "" the local bus) to df.
    ''' </summary>
    Public MustOverride Sub LLI_MasterDiscoveryGetReq(ByVal IPAddress As String, ByRef df As clsMasterDiscoveryList, ByVal Callback As dlg_MasterDiscoveryGet)
    Public MustOverride Sub LLI_MasterDiscoveryBlinkReq(ByVal IPAddress As String, ByVal Callback As dlg_MasterDiscoveryBlink)
    ''' <summary>Gives the master with NewSet.MACAddress its new network parameters.</summary>
    Public MustOverride Sub LLI_MasterDiscoverySetReq(ByVal IPAddress As String, ByVal NewSet As clsMasterDiscoverySet, ByVal Callback As dlg_MasterDiscoverySet)
End Class
