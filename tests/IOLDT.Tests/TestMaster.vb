Imports IOLDT_C
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_M
Imports IOLDT_MC
Imports IOLDT_P
Imports IOLDT_SIM
Imports Xunit

''' <summary>
''' Runs a project master against the simulated master over its communication classes. Each fact
''' starts from a fresh catalog and project made by NewMaster.
''' </summary>
Public Class TestMaster
    ''' <summary>
    ''' All three fields are set by NewMaster, so every fact calls it before using them.
    ''' </summary>
    Private DCtg As clsDeviceCatalog
    Private Project As clsProject
    Private Key As String

    ' A project master of the simulated type, assigned to the simulated master at 127.0.0.11, and the
    ' device catalog with both test IODDs.
    Private Function NewMaster() As clsMaster
        ' The settings file next to the test binaries defines the simulated masters and the
        ' devices on their ports.
        clsSimulation.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsSimulation.SettingsFile))
        Dim Source As String = Nothing
        DCtg = TestDeviceCatalog.NewCatalog(Source)
        DCtg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromDir)
        Dim MCtg As clsMasterCatalog = TestMasterCatalog.NewCatalog()
        Project = New clsProject(DCtg, MCtg)
        ' Master type 1000/4660 is taken from the catalog, with simulated CI and LLI objects.
        Dim M As New clsMaster(MCtg.GetMasterType(1000, 4660), New clsSimCI, New clsSimLLI(False))
        M.MasterInstanceData.CommRef = "127.0.0.11"
        ' AddMaster returns the master's key in the project, here "SUB_PN000_M001".
        Key = Project.AddMaster("SUB_PN000", M)
        Return M
    End Function

    Private Shared Function GoOnline(ByVal M As Master_Interface) As Master_Interface.eGoOnlineResult
        ' Result stays -1 if the result callback does not arrive within the five seconds waited
        ' below.
        Dim Result As Master_Interface.eGoOnlineResult = -1
        Dim Done As New Threading.ManualResetEvent(False)
        Call New clsMasterGoOnline(M, Nothing, Nothing).GoOnline(Sub(r)
                                                                     Result = r
                                                                     Done.Set()
                                                                 End Sub, Nothing, Sub(ByRef b As Byte) M.MasterConfigState = b)
        Done.WaitOne(5000)
        Return Result
    End Function

    ''' <summary>
    ''' Turns a callback-style request into a blocking call. Start gets a callback that stores its
    ''' argument and wakes the waiting thread.
    ''' </summary>
    Private Shared Function Wait(Of T)(ByVal Start As Action(Of Action(Of T))) As T
        Dim Result As T = Nothing
        Dim Done As New Threading.ManualResetEvent(False)
        Start(Sub(r)
                  Result = r
                  Done.Set()
              End Sub)
        ' The outcome of WaitOne is ignored, so a callback missing after five seconds makes this
        ' return the default of T.
        Done.WaitOne(5000)
        Return Result
    End Function

    <Fact>
    Public Sub GoOnlineReadsPortsAndProcessData()
        Dim M As clsMaster = NewMaster()
        Assert.Equal(4, M.GetNbOfPorts)
        ' Ports are indexed from 0 while their names count from 1, so index 2 is "Port 3".
        Assert.Equal("Port 3", M.IOL_Master_Port(2).PortName)
        Assert.Equal(CI.eConfiguredMode.IOLINK_OP, M.IOL_Master_Port(0).PortMode)
        Assert.Equal("SUB_PN000_M001", Key)
        Assert.Same(M, Project.GetMaster(Key))
        Assert.Null(Project.GetMaster("SUB_PN000_M002"))
        ' A master with neither an LLI nor a CommRef reports that no master is assigned.
        Assert.Equal(Master_Interface.eGoOnlineResult.NoMasterAssigned, GoOnline(New clsMaster(M.MasterType, New clsSimCI, Nothing)))
        Dim Unreachable As New clsMaster(M.MasterType, New clsSimCI, Nothing)
        Unreachable.MasterInstanceData.CommRef = "127.0.0.99"
        Assert.Equal(Master_Interface.eGoOnlineResult.ConnectionFailed, GoOnline(Unreachable))

        ' M itself goes online only after the two failing attempts, which used separate master
        ' objects.
        Assert.Equal(Master_Interface.eGoOnlineResult.success, GoOnline(M))
        Assert.Equal(CByte(CI.eMCS.ToolConnected), M.MasterConfigState)
        ' Port 0 has a device in the simulation; port 1 has none.
        Assert.Equal(CI.eDeviceConnected.Connected, M.IOL_Master_Port(0).DeviceConnected)
        Assert.Equal(CI.eDeviceConnected.NotConnected, M.IOL_Master_Port(1).DeviceConnected)
        ' Device communication for port 0 over the master's CI.
        Dim Com As New clsDeviceCom(M.IOL_Master_Port(0), M.MCI, "127.0.0.11", 0)
        Assert.Equal(CI.eCommState.ESTABCOM, CType(Com.IOL_GetCommState, CI.eCommState))
        ' Wait turns the process data read callback into a return value.
        Dim PD As CI.clsProcessData() = Wait(Of CI.clsProcessData())(Sub(r) Com.IOL_ReadProcessDataInputsReq(Sub(ByRef p() As CI.clsProcessData, ByRef e As CI.eError) r(p)))
        Assert.Equal(New Byte() {&HA, &H65}, PD(0).data)
        ' Disconnecting the master also takes port 0's device communication offline.
        M.MCI.IOL_DisconnectReq()
        Assert.Equal(CI.eDeviceConnected.Offline, Com.IOL_GetCommState)
    End Sub

    <Fact>
    Public Sub DeviceUploadWriteAndErrors()
        Dim M As clsMaster = NewMaster()
        GoOnline(M)
        Dim P = M.IOL_Master_Port(0)
        Dim D As New clsDevice(DCtg.DeviceType(DCtg.GetCatalogKey(1000, 4097), False), Nothing, 0, New clsDeviceCom(P, M.MCI, "127.0.0.11", 0),
                               Device_Interface.eUserRole.Specialist, "en", Nothing, DCtg.StdEventCollection, DCtg.StdErrorCollection)
        ' Upload reads the variables from the simulated device, after which the value of index 64
        ' counts as synchronized.
        D.Upload()
        Dim Setpoint = D.VariableInstance(64).Value.InstanceItemValue(0)
        Assert.Equal(e_VariableState.synchronized_with_device, Setpoint.State)
        Assert.Equal("100", Setpoint.Value)
        ' Index 16 holds the vendor name text.
        Assert.Equal("Simtek Automation", D.VariableInstance(16).Value.InstanceItemValue(0).Value)
        ' Index 65 is shown through GetValueUI, which gives the value's text "On" rather than its
        ' number.
        Assert.Equal("On", D.VariableInstance(65).Value.InstanceItemValue(0).GetValueUI("", "", ""))
        ' the standard command is write-only and not read; no changes, nothing written
        Assert.Equal(e_VariableState.empty, D.VariableInstance(2).Value.InstanceItemValue(0).State)
        ' Right after an upload nothing has changed, so WriteChanged reports NoChangedValue.
        Assert.Equal(clsUpDownload.eErr.NoChangedValue, D.WriteChanged())

        ' The entered text is accepted without an input error and marks the value as changed until
        ' it is written.
        Assert.Equal(Datatype_Interface.eUIInputError.NoErr, Setpoint.PutValueUI("250", "", "", "", ""))
        Assert.Equal(e_VariableState.changed, Setpoint.State)
        Assert.Equal(clsUpDownload.eErr.NoErr, D.WriteChanged())
        Assert.Equal(e_VariableState.synchronized_with_device, Setpoint.State)
        ' Uploading again reads 250 back, which shows the write reached the simulated device.
        D.Upload()
        Assert.Equal("250", Setpoint.Value)

        ' a value the device does not have: a read error with its text
        clsSimulation.Masters(0).Ports(0).Device.Store.Remove("65.0")
        ' With index 65 gone from the store, its read fails on this upload.
        D.Upload()
        Dim Mode = D.VariableInstance(65).Value.InstanceItemValue(0)
        Assert.Equal(e_VariableState.read_error, Mode.State)
        ' The device's error code 0x8011 is kept on the value.
        Assert.Equal(&H8011, Mode.Err)
        Assert.Equal("0x8011: Index not available", D.GetErrorText(&H8011))
        ' A code without a known text is given as its hexadecimal number only.
        Assert.Equal("0x80FF", D.GetErrorText(&H80FF))
        M.MCI.IOL_DisconnectReq()
        ' Once the master is disconnected, WriteChanged refuses with NoConnectedDevice.
        Assert.Equal(clsUpDownload.eErr.NoConnectedDevice, D.WriteChanged())
    End Sub

    <Fact>
    Public Sub DataStorageRoundTripAndEvents()
        Dim M As clsMaster = NewMaster()
        GoOnline(M)
        Dim Events As New List(Of UShort)
        ' Every event code the master receives is collected in arrival order.
        M.MCI.IOL_EventRegister(Sub(p As UInt32, ByRef e As CI.clsEvent) Events.Add(e.EventCode))
        Dim Done As New Threading.ManualResetEvent(False)
        Dim Result As CI.eDSCommand
        ' The shared result callback of the data storage requests; it checks for NoError and
        ' signals Done.
        Dim OK As CI.dlg_IOL_Result = Sub(p As UInt32, ByRef e As CI.eError)
                                          Assert.Equal(CI.eError.NoError, e)
                                          Done.Set()
                                      End Sub
        ' The upload command fills the master's data storage content for port 0, which is read
        ' back just below.
        M.MCI.IOL_DSCommandReq(0, CI.eDSCommand.UpLoad, OK)
        Dim Content() As Byte = Wait(Of Byte())(Sub(r) M.MCI.IOL_DSContentGetReq(0, Sub(p As UInt32, ByRef d() As Byte, ByRef e As CI.eError) r(d)))
        Assert.Equal(New Byte() {0, 64, 0, 2, 0, 100, 0, 65, 0, 1, 1}, Content)
        ' the project keeps the content; the device is changed, then the content goes back down
        clsSimulation.Masters(0).Ports(0).Device.Store("64.0") = {0, 7}
        M.MCI.IOL_DSCommandReq(0, CI.eDSCommand.Clear, OK)
        ' After Clear the master's content for the port is empty.
        Assert.Empty(Wait(Of Byte())(Sub(r) M.MCI.IOL_DSContentGetReq(0, Sub(p As UInt32, ByRef d() As Byte, ByRef e As CI.eError) r(d))))
        ' Done is reset before each request so that WaitOne waits for that request's answer, not
        ' an earlier one.
        Done.Reset()
        ' The saved content is given back to the master before the download command.
        M.MCI.IOL_DSContentSetReq(0, Content, OK)
        Done.WaitOne(5000)
        Done.Reset()
        M.MCI.IOL_DSCommandReq(0, CI.eDSCommand.DownLoad, OK)
        Done.WaitOne(5000)
        ' The short sleep gives the download time to reach the simulated device before its store
        ' is read.
        Threading.Thread.Sleep(200)
        ' The uploaded value, 100, is back in place of 7.
        Assert.Equal(New Byte() {0, 100}, clsSimulation.Masters(0).Ports(0).Device.Store("64.0"))
        Assert.Equal(New UShort() {&H33, &H2B, &H2C, &H32, &H28, &H29}, Events.ToArray)
        ' a pulled device is reported by the port event 0x10, and data storage of a port without device fails
        clsSimulation.SetDeviceConnected(clsSimulation.Masters(0), 2, False)
        Threading.Thread.Sleep(200)
        Assert.Equal(&H10US, Events.Last)
        ' With no device on port 2, the upload command gives PortError.
        Assert.Equal(CI.eError.PortError, Wait(Of CI.eError)(Sub(r) M.MCI.IOL_DSCommandReq(2, CI.eDSCommand.UpLoad, Sub(p As UInt32, ByRef e As CI.eError) r(e))))
    End Sub

    <Fact>
    Public Sub CheckConfigTakesFoundDevicesOver()
        Dim M As clsMaster = NewMaster()
        ' Port 3 is set to NC before going online, and the check then reports nothing for it.
        M.IOL_Master_Port(3).PortMode = CI.eConfiguredMode.NC
        GoOnline(M)
        Dim Found() As Master_Interface.clsIOL_Master_Port = Nothing
        Dim Closed As New List(Of Device_Interface)
        Dim Done As New Threading.ManualResetEvent(False)
        ' A generic device of vendor 1 is put on port 2 as the old view that the takeover must
        ' close.
        Dim Old As New clsDevice(Nothing, New Device_Interface.clsGenericDevice With {.vendorId = 1}, 0, Nothing, Device_Interface.eUserRole.Specialist, "en", Nothing, Nothing, Nothing)
        M.IOL_Master_Port(2).Device = Old
        ' The callbacks signal completion, hand over the ports found, do nothing for the third
        ' callback, answer Yes to the takeover and record each device that is closed.
        Call New clsCheckIOLConfig().CheckConfig(M, Sub() Done.Set(), Sub(ByRef IOLM As Master_Interface, ByRef RP() As Master_Interface.clsIOL_Master_Port) Found = RP,
                                                 Sub()
                                                 End Sub, Function() Master_Interface.eTakeOver.Yes, Sub(ByRef D As Device_Interface) Closed.Add(D),
                                                 Device_Interface.eUserRole.Specialist, "en", DCtg)
        Assert.True(Done.WaitOne(10000))
        ' Port 0's device is found with device id 4097, together with its serial number.
        Assert.Equal(4660 * 0 + 4097, Found(0).ConfiguredDeviceID)
        Assert.Equal("TS100-0001", Found(0).ConfiguredSerialNumber)
        ' Port 1 has no device, so its found vendor id is 0.
        Assert.Equal(0, Found(1).ConfiguredVendorID)
        ' Port 3, in NC mode, has no entry.
        Assert.Null(Found(3))
        ' taken over: ports 1 and 3 get their device types from the catalog, the old view is closed
        Assert.Equal("TS100 temperature sensor", M.IOL_Master_Port(0).DeviceName)
        ' Port 2 holds the device of the 1.0.1 IODD, device id 4096, so its revision is V10.
        Assert.Equal(IOLDT_IODI.iIODI.eIOLRevision.V10, M.IOL_Master_Port(2).ConfiguredRevisionID)
        Assert.Equal("TS10 level sensor", M.IOL_Master_Port(2).DeviceName)
        Assert.Same(Old, Closed.Single)
        ' The project's key for the type is the catalog key with its first two characters replaced
        ' by "D_" and with "_0" appended.
        Assert.True(Project.isInUse("D_" & DCtg.GetCatalogKey(1000, 4096).Substring(2) & "_0"))
        Assert.True(Project.isInUse("M_0_0"))
        ' The key of a type that no port uses is not in use.
        Assert.False(Project.isInUse("D_9_0"))
        M.IOL_Master_Port(2).Device = Nothing
        ' With port 2 emptied, the catalog key of that type is not reported in use.
        Assert.False(Project.isInUse(DCtg.GetCatalogKey(1000, 4096)))
        ' an unknown device type becomes a generic device
        clsSimulation.Masters(0).Ports(0).Device.DeviceID = 77
        Done.Reset()
        ' Cancel declines the takeover.
        Call New clsCheckIOLConfig().CheckConfig(M, Sub() Done.Set(), Sub(ByRef IOLM As Master_Interface, ByRef RP() As Master_Interface.clsIOL_Master_Port) Found = RP,
                                                 Sub()
                                                 End Sub, Function() Master_Interface.eTakeOver.Cancel, Sub(ByRef D As Device_Interface) Closed.Add(D),
                                                 Device_Interface.eUserRole.Specialist, "en", DCtg)
        Assert.True(Done.WaitOne(10000))
        ' The unknown type's name gives the ids in hex: vendor 1000 is 0x03E8 and device 77 is
        ' 0x4D.
        Assert.Equal("unknown: VendorID 0x03E8 DeviceID 0x00004D", Found(0).DeviceName)
        ' Because the takeover was declined, the port keeps the name from the earlier takeover.
        Assert.Equal("TS100 temperature sensor", M.IOL_Master_Port(0).DeviceName)
    End Sub
End Class
