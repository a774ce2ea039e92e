Imports IOLDT_C
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_GUI
Imports IOLDT_M
Imports IOLDT_MC
Imports IOLDT_P
Imports IOLDT_SIM
Imports Xunit

Public Class TestMasterView
    ''' <summary>
    ''' Path of the temp copy of the simulation settings. DeviceLostAndRegainedFromTheSettingsFile
    ''' rewrites this file while online to change what the simulation reports.
    ''' </summary>
    Private Settings As String
    Private DCtg As clsDeviceCatalog
    Private M As clsMaster
    Private MCtg As clsMasterCatalog
    Private View As ucMaster
    ''' <summary>
    ''' Set by the import callback passed in Show to "vendor/device", so a test can see which pair
    ''' the view asked to import.
    ''' </summary>
    Private Imported As String = ""

    ' Pumps the window's messages until Condition holds (at most Seconds).
    Friend Shared Function Until(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        ' Now is read on each pass, so the wait ends after about Seconds even if Condition never
        ' holds; the result is Condition checked once more after the loop.
        Dim Limit As Date = Now.AddSeconds(Seconds)
        While Not Condition() And Now < Limit
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return Condition()
    End Function

    Friend Shared Sub Raise(ByVal C As Control, ByVal Method As String, ByVal e As EventArgs)
        ' Calls a protected handler such as OnCellContentClick by name, to act as if the event had
        ' fired. A name that matches no non-public instance method makes GetMethod return Nothing,
        ' so the call throws.
        C.GetType().GetMethod(Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, {e})
    End Sub

    ' A copy of IOLDT_SIM.xml as the simulation's settings, both test IODDs and a project master
    ' assigned to 127.0.0.11, whose view Show opens in a window as frmMain does.
    Private Sub NewMaster(Optional ByVal IODD As String = Nothing)
        Settings = TestIODD.TempFile(clsSimulation.SettingsFile, IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsSimulation.SettingsFile)))
        clsSimulation.Load(Settings)
        Dim Source As String = Nothing
        DCtg = TestDeviceCatalog.NewCatalog(Source)
        If Not IsNothing(IODD) Then IO.File.WriteAllText(IO.Path.Combine(Source, "Simtek-TS100-20240101-IODD1.1.xml"), IODD)
        DCtg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromDir)
        MCtg = TestMasterCatalog.NewCatalog()
        ' Master type 1000/4660 comes from the SIM4 description, with simulated CI and LLI, so
        ' nothing goes past the simulation.
        M = New clsMaster(MCtg.GetMasterType(1000, 4660), New clsSimCI, New clsSimLLI(False))
        ' This address ties the project master to the simulated master that the tests reach as
        ' clsSimulation.Masters(0).
        M.MasterInstanceData.CommRef = "127.0.0.11"
        Call New clsProject(DCtg, MCtg).AddMaster("SUB_PN000", M)
    End Sub

    Private Sub PutDevice(ByVal Port As Integer, ByVal DT As clsDeviceType, Optional ByVal Generic As Device_Interface.clsGenericDevice = Nothing)
        Dim P = M.IOL_Master_Port(Port)
        ' The device gets its own clsDeviceCom on the same master CI, address and port, plus the
        ' catalog's standard event and error collections.
        P.Device = New clsDevice(DT, Generic, 0, New clsDeviceCom(P, M.MCI, "127.0.0.11", Port), Device_Interface.eUserRole.Specialist, "en",
                                 New Device_Interface.clsMyMaster("", "127.0.0.11", "SIM-4", P.PortName, P.PinName, Port), DCtg.StdEventCollection, DCtg.StdErrorCollection)
        P.ConfiguredVendorID = 1000
        ' When DT is Nothing the id comes from Generic, so one of the two must be given or this
        ' line fails.
        P.ConfiguredDeviceID = If(IsNothing(DT), Generic.deviceId, DT.ProfileBody.DeviceIdentity.deviceId)
    End Sub

    Private Sub Show()
        ' The view sits in a shown form so its controls and grid rows exist. Every callback is
        ' empty except the IODD import, which records its vendor and device ids in Imported.
        Dim F As New Form With {.Width = 1000, .Height = 700}
        View = New ucMaster With {.Dock = DockStyle.Fill}
        F.Controls.Add(View)
        F.Show()
        View.Open(M, MCtg, DCtg, Sub(ByRef D As Device_Interface, R As Device_Interface.eUserRole)
                                    End Sub, Sub()
                                             End Sub, Sub(ByRef D As Device_Interface)
                                                      End Sub, Sub()
                                                               End Sub, Sub(V As Integer, D As Integer, R As IOLDT_IODI.iIODI.eIOLRevision) Imported = V & "/" & D,
                  False, Device_Interface.eUserRole.Specialist, "en", "en", Nothing)
    End Sub

    Private Function Led(ByVal Row As Integer, ByVal Column As String) As Color
        ' The LED cell holds a Bitmap; its pixel at (8, 8) is compared with the same pixel of the
        ' resource LED images to tell the states apart.
        Return CType(View.DGV_Ports.Rows(Row).Cells(Column).Value, Bitmap).GetPixel(8, 8)
    End Function

    <Fact>
    Public Sub PortLedsFollowTheSimulatedPins()
        NewMaster()
        ' Port 1 is set as an output and port 3 as an input, with the simulated input on port 3
        ' already high before going online, so the first poll should show it yellow.
        M.IOL_Master_Port(1).PortMode = CI.eConfiguredMode.SIO_OUTPUT
        M.IOL_Master_Port(3).PortMode = CI.eConfiguredMode.SIO_INPUT
        clsSimulation.Masters(0).Ports(3).DI = True
        Show()
        View.GoOnline()
        Dim Yellow As Color = IOLDT_GUI.My.Resources.SIO_LED_Yellow.GetPixel(8, 8)
        Assert.True(Until(Function() Led(3, "p_Inp") = Yellow))
        Dim Output = Function() clsSimulation.Masters(0).Ports(1).PDOut.FirstOrDefault()
        ' Each click on port 1's output cell toggles it: the first click drives 1 and the second
        ' drives 0. The first process-data byte of the simulated port and the master's ValueSIOOut
        ' must both follow.
        For Each Value As Byte In {1, 0}
            Raise(View.DGV_Ports, "OnCellContentClick", New DataGridViewCellEventArgs(View.DGV_Ports.Columns("p_Out").Index, 1))
            Assert.True(Until(Function() Output() = Value And M.IOL_Master_Port(1).ValueSIOOut = (Value = 1)))
        Next
        clsSimulation.Masters(0).Ports(3).DI = False
        Assert.True(Until(Function() Led(3, "p_Inp") = IOLDT_GUI.My.Resources.SIO_LED_Off.GetPixel(8, 8)))
        View.GoOffline()
    End Sub

    <Fact>
    Public Sub DevicePDLengthInBytesRoundsUp()
        ' ProcessDataIn is cut from 16 to 12 bits; 12 bits need 2 whole bytes, so the input length
        ' reads 2, while the unchanged output gives 1.
        NewMaster(TestDeviceCatalog.Restamp(IO.File.ReadAllText(TestIODD.Data("Simtek-TS100-20240101-IODD1.1.xml")).Replace("<ProcessDataIn id=""PDIn"" bitLength=""16"">", "<ProcessDataIn id=""PDIn"" bitLength=""12"">")))
        PutDevice(0, DCtg.DeviceType(DCtg.GetCatalogKey(1000, 4097), False))
        Show()
        Assert.Equal("2", View.tb_DPDL_I.Text)
        Assert.Equal("1", View.tb_DPDL_O.Text)
        ' a negative SA is taken as 0
        View.tb_SA.Text = "-5"
        ' Leaving the box is what applies the SA value, and -5 is shown as 0 afterwards.
        Raise(View.tb_SA, "OnLeave", EventArgs.Empty)
        Assert.Equal("0", View.tb_SA.Text)
    End Sub

    <Fact>
    Public Sub UnknownDeviceOffersImportIODD()
        NewMaster()
        PutDevice(3, Nothing, New Device_Interface.clsGenericDevice With {.vendorId = 1000, .deviceId = 77})
        Show()
        ' Entering port 3's device cell first makes the menu that opens next refer to that port.
        ' Its unknown vendor 1000 and device 77 are then passed to the import callback.
        Raise(View.DGV_Ports, "OnCellMouseEnter", New DataGridViewCellEventArgs(View.DGV_Ports.Columns("p_Device").Index, 3))
        View.CMS_DGV_Ports_Device.Show(View, New Point(10, 10))
        Assert.True(View.CMS_DGV_Ports_Device_ImportIODD.Available)
        View.CMS_DGV_Ports_Device_ImportIODD.PerformClick()
        Assert.Equal("1000/77", Imported)
    End Sub

    <Fact>
    Public Sub DeviceLostAndRegainedFromTheSettingsFile()
        NewMaster()
        PutDevice(0, DCtg.DeviceType(DCtg.GetCatalogKey(1000, 4097), False))
        Show()
        View.GoOnline()
        Dim P = M.IOL_Master_Port(0)
        Assert.True(Until(Function() P.DeviceConnected = CI.eDeviceConnected.Connected))
        Dim Text As String = IO.File.ReadAllText(Settings)
        ' Marking the device's serial connected="false" in the running settings file makes the
        ' simulation report the device gone, so the simulation must reread this file while online.
        IO.File.WriteAllText(Settings, Text.Replace("serial=""TS100-0001""", "serial=""TS100-0001"" connected=""false"""))
        Assert.True(Until(Function() P.DeviceConnected = CI.eDeviceConnected.NotConnected))
        IO.File.WriteAllText(Settings, Text)
        Assert.True(Until(Function() P.DeviceConnected = CI.eDeviceConnected.Connected))
        ' The test expects two events with the same code, in the order appears then disappears.
        Dim Events = P.Device.EventQueue.ToArray.Cast(Of CI.clsEvent).Select(Function(e) Hex(e.EventCode) & " " & e.Mode.ToString).ToArray
        Assert.Equal({"10 " & CI.eEventMode.appears.ToString, "10 " & CI.eEventMode.disappears.ToString}, Events)
        View.GoOffline()
    End Sub
End Class
