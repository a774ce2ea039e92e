Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC

'---------------------------------------------------------------------------------------------------------------
' Prüfung der Geräte an den Ports eines verbundenen Masters gegen die Konfiguration und Übernahme gefundener Geräte
'---------------------------------------------------------------------------------------------------------------
Public Class clsCheckIOLConfig
    Public Delegate Sub dlg_Done()
    Public Delegate Sub dlg_Open(ByRef IOLM As Master_Interface, ByRef RP() As Master_Interface.clsIOL_Master_Port)
    Public Delegate Sub dlg_Show()
    Public Delegate Function dlg_TakeOver() As Master_Interface.eTakeOver
    Public Delegate Sub dlg_Device_GUI_Close(ByRef D As Device_Interface)

    ''' <summary>
    ''' Off the UI thread: reads what each IO-Link port's device is, hands the found ports to the dialog,
    ''' waits for the user's choice, takes the found devices over (closing the views of replaced devices)
    ''' and calls Done.
    ''' </summary>
    Public Sub CheckConfig(ByVal IOLM As Master_Interface, ByVal Done As dlg_Done, ByVal Open As dlg_Open, ByVal Show As dlg_Show,
                           ByVal TakeOverChoice As dlg_TakeOver, ByVal Device_GUI_Close As dlg_Device_GUI_Close,
                           ByVal UserRole As Device_Interface.eUserRole, ByVal Language As String, ByVal DCtg_BL As DeviceCatalogBLInterface)
        ' The work runs on a background thread because FoundPort can wait up to
        ' clsUpDownload.Timeout per port and TakeOverChoice blocks until the user answers. All the
        ' delegates are invoked on this thread, so a caller that touches UI must marshal the call
        ' itself. IsBackground lets the process end without waiting for the thread.
        Dim t As New Threading.Thread(Sub() Check(IOLM, Done, Open, Show, TakeOverChoice, Device_GUI_Close, UserRole, Language, DCtg_BL)) With {.IsBackground = True}
        t.Start()
    End Sub

    Private Sub Check(ByVal IOLM As Master_Interface, ByVal Done As dlg_Done, ByVal Open As dlg_Open, ByVal Show As dlg_Show,
                      ByVal TakeOverChoice As dlg_TakeOver, ByVal Device_GUI_Close As dlg_Device_GUI_Close,
                      ByVal UserRole As Device_Interface.eUserRole, ByVal Language As String, ByVal DCtg_BL As DeviceCatalogBLInterface)
        ' VB sizes the array by its upper bound, so the length equals GetNbOfPorts and the index
        ' equals the port id. With zero ports the bound is -1, which gives an empty array and
        ' skips both loops.
        Dim RP(IOLM.GetNbOfPorts - 1) As Master_Interface.clsIOL_Master_Port
        For i As Integer = 0 To RP.Length - 1
            ' Ports are queried one after another, so the waits add up: for example, 8 silent
            ' IO-Link ports cost up to 8 timeouts before the dialog opens.
            RP(i) = FoundPort(IOLM, i, UserRole, Language, DCtg_BL)
        Next
        ' The order is fixed: Open receives the found ports, Show displays them, and only then is
        ' the user asked for the take-over choice.
        Open(IOLM, RP)
        Show()
        If TakeOverChoice() = Master_Interface.eTakeOver.Yes Then
            For i As Integer = 0 To RP.Length - 1
                ' Nothing marks a port that was not in an IO-Link mode or did not answer. A vendor
                ' ID of 0 marks a port with no identity to take over.
                If IsNothing(RP(i)) OrElse RP(i).ConfiguredVendorID = 0 Then Continue For
                Dim Target As Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port(i)
                ' A port already holding the same vendor, device, revision and serial number is
                ' left alone only if its device has a catalog type. A generic device is rebuilt
                ' even when the IDs match, so a type added to the catalog since then gets picked
                ' up.
                If Target.ConfiguredVendorID = RP(i).ConfiguredVendorID And Target.ConfiguredDeviceID = RP(i).ConfiguredDeviceID And
                   Target.ConfiguredRevisionID = RP(i).ConfiguredRevisionID And Target.ConfiguredSerialNumber = RP(i).ConfiguredSerialNumber And
                   Not IsNothing(Target.Device) AndAlso Not IsNothing(Target.Device.DeviceType) Then Continue For
                ' The old device's view is closed before TakeOver replaces Target.Device, so no
                ' open view stays bound to the discarded device.
                If Not IsNothing(Target.Device) Then Device_GUI_Close(Target.Device)
                TakeOver(RP(i), Target, i, IOLM, DCtg_BL)
            Next
        End If
        ' Done is reached whether or not the user chose to take over.
        Done()
    End Sub

    ' The port as the master finds it: Nothing when the port is not in an IO-Link mode or does not answer.
    Private Function FoundPort(ByVal IOLM As Master_Interface, ByVal i As Integer, ByVal UserRole As Device_Interface.eUserRole,
                               ByVal Language As String, ByVal DCtg_BL As DeviceCatalogBLInterface) As Master_Interface.clsIOL_Master_Port
        Dim P As Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port(i)
        ' SIO, NC and other non-IO-Link modes return Nothing without any request to the master.
        If P.PortMode <> CI.eConfiguredMode.IOLINK_OP And P.PortMode <> CI.eConfiguredMode.IOLINK_PO Then Return Nothing
        Dim PM As CI.clsPortMode = Nothing
        ' IOL_GetModeReq answers through a callback; the event turns it into a blocking call on
        ' this worker thread.
        Dim Answer As New Threading.ManualResetEvent(False)
        ' PM is set only when the answer carries no error, so an error answer looks the same as no
        ' answer.
        IOLM.MCI.IOL_GetModeReq(CUInt(i), Sub(port As UInt32, ByRef m As CI.clsPortMode, ByRef e As CI.eError)
                                              If e = CI.eError.NoError Then PM = m
                                              Answer.Set()
                                          End Sub)
        ' The return value of WaitOne is ignored; after a timeout PM is still Nothing and the next
        ' line treats the port as not answering.
        Answer.WaitOne(clsUpDownload.Timeout)
        If IsNothing(PM) Then Return Nothing
        ' A new port object is built so that the project's own port (P) is not changed before the
        ' user decides. It copies P's names and mode and adds the state the master reports.
        Dim R As New Master_Interface.clsIOL_Master_Port With {.id = i, .ModuleName = P.ModuleName, .PortName = P.PortName, .PinName = P.PinName,
            .Physics = P.Physics, .PortMode = P.PortMode, .PortModeDetails = P.PortModeDetails, .DeviceConnected = PM.DeviceConnected}
        ' Any state other than Connected, such as a wrong or missing device, is returned without
        ' an identity or a device.
        If PM.DeviceConnected <> CI.eDeviceConnected.Connected Then Return R
        R.ConfiguredVendorID = PM.VendorID
        R.ConfiguredDeviceID = PM.DeviceID
        R.ConfiguredRevisionID = PM.RevisionID
        R.ConfiguredSerialNumber = PM.SerialNumber
        R.NbOfInputData = PM.NbOfInputData
        R.NbOfOutputData = PM.NbOfOutputData
        R.Device = NewDevice(R, IOLM, DCtg_BL, UserRole, Language)
        Return R
    End Function

    ''' <summary>
    ''' The device of Port: its type from the catalog by the port's IDs (variant of the product ID), or
    ''' a generic device when the catalog has none.
    ''' </summary>
    Private Shared Function NewDevice(ByVal Port As Master_Interface.clsIOL_Master_Port, ByVal IOLM As Master_Interface, ByVal DCtg_BL As DeviceCatalogBLInterface,
                                      ByVal UserRole As Device_Interface.eUserRole, ByVal Language As String) As Device_Interface
        Dim Key As String = DCtg_BL.GetCatalogKey(Port.ConfiguredVendorID, Port.ConfiguredDeviceID)
        ' An empty key means the catalog has no entry for these IDs, and the lookup is skipped.
        Dim DT As clsDeviceType = If(Key = "", Nothing, DCtg_BL.DeviceType(Key, False))
        Dim Generic As Device_Interface.clsGenericDevice = Nothing
        If IsNothing(DT) Then
            ' Exactly one of DT and Generic ends up non-Nothing, and both are passed to clsDevice.
            ' SelectedVariantIndex -1 marks "no catalog variant".
            Generic = New Device_Interface.clsGenericDevice With {.vendorId = Port.ConfiguredVendorID, .deviceId = Port.ConfiguredDeviceID,
                                                                  .revisionId = Port.ConfiguredRevisionID, .productId = Port.ProductId}
            Port.SelectedVariantIndex = -1
        Else
            Dim Variants = DT.ProfileBody.DeviceIdentity.DeviceVariantCollection
            ' FindIndex returns -1 when no variant matches or the product ID is empty, and Max
            ' turns that into variant 0. For example, with variants A, B, C a product ID "B" gives
            ' 1, while "" or "X" gives 0.
            Port.SelectedVariantIndex = Math.Max(0, Array.FindIndex(Variants, Function(v) v.productId = Port.ProductId And Port.ProductId <> ""))
            ' The port's product ID is rewritten to the chosen variant's, so an unknown product ID
            ' becomes the first variant's. The Length check avoids indexing an empty array.
            If Variants.Length > 0 Then Port.ProductId = Variants(Port.SelectedVariantIndex).productId
        End If
        ' The device gets the master's config state at construction; clsMaster's MasterConfigState
        ' setter keeps it current afterwards.
        Dim MyMaster As New Device_Interface.clsMyMaster(IOLM.MasterInstanceData.ProjectId, IOLM.MasterInstanceData.CommRef, IOLM.MasterType.GetDeviceName,
                                                         Port.PortName, Port.PinName, Port.id) With {.MasterConfigStatus = IOLM.MasterConfigState}
        ' The communication object is bound to this port's id, so every request the device makes
        ' goes to that port on the master.
        Return New clsDevice(DT, Generic, Port.SelectedVariantIndex, New clsDeviceCom(Port, IOLM.MCI, IOLM.MasterInstanceData.CommRef, Port.id),
                             UserRole, Language, MyMaster, DCtg_BL.StdEventCollection, DCtg_BL.StdErrorCollection)
    End Function

    ''' <summary>
    ''' Takes the device of Source into Target (port Row of IOLM): identity, revision, serial number,
    ''' PD lengths and a new device built against the catalog as it is now.
    ''' </summary>
    Public Sub TakeOver(ByVal Source As Master_Interface.clsIOL_Master_Port, ByVal Target As Master_Interface.clsIOL_Master_Port, ByVal Row As Integer,
                        ByVal IOLM As Master_Interface, ByVal DCtg_BL As DeviceCatalogBLInterface)
        ' Taken-over devices are always built with the Specialist role. The language is kept from
        ' the replaced device, or left empty when there is none.
        Dim UserRole As Device_Interface.eUserRole = Device_Interface.eUserRole.Specialist
        Dim Language As String = ""
        If Not IsNothing(Target.Device) AndAlso Not IsNothing(Target.Device.Language) Then Language = Target.Device.Language
        Target.ConfiguredVendorID = Source.ConfiguredVendorID
        Target.ConfiguredDeviceID = Source.ConfiguredDeviceID
        Target.ConfiguredRevisionID = Source.ConfiguredRevisionID
        Target.ConfiguredSerialNumber = Source.ConfiguredSerialNumber
        ' ProductId is copied before NewDevice runs so that variant selection uses the product ID
        ' that was found. NewDevice may then overwrite it with the chosen variant's.
        Target.ProductId = Source.ProductId
        ' The PD lengths change only if the source reports at least one of them as non-zero; 0/0
        ' keeps the project's configured lengths.
        If Source.NbOfInputData > 0 Or Source.NbOfOutputData > 0 Then
            Target.NbOfInputData = Source.NbOfInputData
            Target.NbOfOutputData = Source.NbOfOutputData
        End If
        ' With vendor ID 0 the identity fields are overwritten, but the old device and its
        ' connection state stay in place.
        If Target.ConfiguredVendorID = 0 Then Return
        Target.Device = NewDevice(Target, IOLM, DCtg_BL, UserRole, Language)
        ' The connection state is copied last, after the new device exists.
        Target.DeviceConnected = Source.DeviceConnected
    End Sub
End Class
