'---------------------------------------------------------------------------------------------------------------
' Stand-in for a master vendor's low-level driver (stubs/IOLDT_SIM): discovery, blink and network parameters
' of the simulated masters. It answers on a worker thread, as a driver does.
'---------------------------------------------------------------------------------------------------------------
Imports IOLDT_CI

Public Class clsSimLLI
    Inherits CI_LLI

    ''' <summary>
    ''' A USB LLI finds no simulated master: all of them sit on Ethernet.
    ''' </summary>
    Private ReadOnly USB As Boolean

    Public Sub New(ByVal USB As Boolean)
        Me.USB = USB
    End Sub

    Private Shared Sub Answer(ByVal Work As Action)
        Dim t As New Threading.Thread(Sub() Work()) With {.IsBackground = True}
        t.Start()
    End Sub

    Public Overrides Sub LLI_MasterDiscoveryGetReq(ByVal IPAddress As String, ByRef df As clsMasterDiscoveryList, ByVal Callback As dlg_MasterDiscoveryGet)
        Dim List As clsMasterDiscoveryList = df
        ' The local USB bus has no simulated master; it answers at once.
        If USB Then
            If Not IsNothing(Callback) Then Callback(List)
            Return
        End If
        Answer(Sub()
                   SyncLock clsSimulation.Lock
                       For Each M In clsSimulation.Masters
                           If Not (IPAddress = "255.255.255.255" Or IPAddress = M.IPAddress) Then Continue For
                           Dim l As List(Of clsMasterDiscoveryGet) = List.MasterDiscoveryGet.ToList
                           l.Add(New clsMasterDiscoveryGet With {.VendorID = M.VendorID, .DeviceID = M.DeviceID, .IPAddress = M.IPAddress,
                               .SubnetMask = M.SubnetMask, .MACAddress = M.MACAddress, .NameOfStation = M.NameOfStation,
                               .UniqueDeviceIdentifier = M.MACAddress, .SerialNumber = M.SerialNumber, .Version = M.RevisionFirmware,
                               .IOStackRevision = M.RevisionIOLStack, .MasterConfigStatus = M.ConfigState, .FW_OutOfDate = eOutOfDate.False})
                           List.MasterDiscoveryGet = l.ToArray
                       Next
                   End SyncLock
                   If Not IsNothing(Callback) Then Callback(List)
               End Sub)
    End Sub

    Public Overrides Sub LLI_MasterDiscoveryBlinkReq(ByVal IPAddress As String, ByVal Callback As dlg_MasterDiscoveryBlink)
        Answer(Sub()
                   Dim err As CI.eError = CI.eError.NotConnected
                   SyncLock clsSimulation.Lock
                       Dim M = clsSimulation.Masters.FirstOrDefault(Function(x) x.IPAddress = IPAddress)
                       If Not IsNothing(M) Then M.BlinkCount += 1 : err = CI.eError.NoError
                   End SyncLock
                   If Not IsNothing(Callback) Then Callback(IPAddress, err)
               End Sub)
    End Sub

    ''' <summary>
    ''' The master with NewSet.MACAddress takes the new address, mask and (when asked) station name;
    ''' a tool connected to it loses its link.
    ''' </summary>
    Public Overrides Sub LLI_MasterDiscoverySetReq(ByVal IPAddress As String, ByVal NewSet As clsMasterDiscoverySet, ByVal Callback As dlg_MasterDiscoverySet)
        Answer(Sub()
                   Dim err As CI.eError = CI.eError.NotConnected
                   Dim Tool As clsSimCI = Nothing
                   SyncLock clsSimulation.Lock
                       Dim M = clsSimulation.Masters.FirstOrDefault(Function(x) x.MACAddress = NewSet.MACAddress)
                       If Not IsNothing(M) Then
                           If M.IPAddress <> NewSet.IPAddress Then Tool = M.Tool
                           M.IPAddress = NewSet.IPAddress
                           M.SubnetMask = NewSet.NetworkMask
                           If NewSet.WriteNetworkName Then M.NameOfStation = NewSet.NetworkName
                           err = CI.eError.NoError
                       End If
                   End SyncLock
                   If Not IsNothing(Tool) Then Tool.LoseLink()
                   If Not IsNothing(Callback) Then Callback(NewSet.IPAddress, err)
               End Sub)
    End Sub
End Class
