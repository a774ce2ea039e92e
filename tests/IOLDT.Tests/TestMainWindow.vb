Imports IOLDT
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_GUI
Imports IOLDT_SIM
Imports Xunit

''' <summary>
''' Drives frmMain and the device views against the simulated master, calling the window's private
''' methods by reflection as its menus would.
''' </summary>
Public Class TestMainWindow
    Private Main As frmMain

    ' A catalog in a fresh user data folder (the IODD view reads the catalog's files from there) and
    ' a folder with both test IODDs.
    Private Shared Function NewCatalog(ByRef Source As String) As clsDeviceCatalog
        ' vPathToDevices is read right after this call and then reset, so the order of the next
        ' two lines matters. The folder it holds first becomes the user data folder, and only then
        ' is the devices path set below it.
        TestDeviceCatalog.NewCatalog(Source)
        IOLDT_C.modCommon.PathUserData = vPathToDevices
        vPathToDevices = IOLDT_C.modCommon.PathUserData & "\Devices\IO-Link"
        ' The catalog is created only after both paths point at the new folder.
        Return New clsDeviceCatalog
    End Function

    Private Function CallMain(ByVal Method As String, ParamArray Args() As Object) As Object
        ' GetMethod returns Nothing for a misspelled or public name, and Invoke then fails with a
        ' NullReferenceException. Args must match the method's parameters in count and order.
        Return GetType(frmMain).GetMethod(Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, Args)
    End Function

    Private Function Views(Of T As Control)(ByVal Page As String) As T
        ' SingleOrDefault gives Nothing when the page holds no control of type T, and throws when
        ' it holds more than one.
        Return Main.TC.TabPages(Page).Controls.OfType(Of T).SingleOrDefault
    End Function

    ' The main window over both test IODDs and the simulated master type; the simulated master at
    ' 127.0.0.11 goes into the project as from Search Master, TS100 onto its port Port as the topology
    ' hands it on.
    Private Sub Open(ByVal Port As Integer)
        ' The simulation settings are loaded first, so the simulated master exists before the
        ' window looks for it.
        clsSimulation.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsSimulation.SettingsFile))
        Dim Source As String = Nothing
        NewCatalog(Source).ImportDeviceTypes(Source, IOLDT_C.CatalogUIInterface.eRange.FromDir)
        ' The catalog key of vendor 1000, device 4097, with "_0" appended, which is the form
        ' ChangeDevice takes.
        Dim Key As String = New clsDeviceCatalog().GetCatalogKey(1000, 4097) & "_0"
        TestMasterCatalog.NewCatalog()
        Main = New frmMain
        Main.Show()
        ' 1000 and 4660 are the vendor and device ids of the simulated master type. The discovery
        ' record carries the simulated master's address.
        CallMain("ChangeMaster", "1000", "4660", "SUB_PN000", New CI_LLI.clsMasterDiscoveryGet With {.IPAddress = "127.0.0.11"}, False)
        ' The port key is the master key "SUB_PN000_M001" plus "_P00" and the port digit, so only
        ' ports 0 to 9 fit this form.
        CallMain("ChangeDevice", Key, "SUB_PN000_M001_P00" & Port, False)
        CallMain("Selected", "SUB_PN000_M001_P00" & Port)
    End Sub

    <Fact>
    Public Sub DeviceViewOfATypeWithoutProcessData()
        Dim Source As String = Nothing
        Dim Ctg As clsDeviceCatalog = NewCatalog(Source)
        Dim IODD As String = IO.File.ReadAllText(TestIODD.Data("Simtek-TS100-20240101-IODD1.1.xml"))
        ' Cuts from "<ProcessDataCollection>" up to, but not including, "<UserInterface>", so the
        ' device type has no process data at all.
        IODD = IODD.Remove(IODD.IndexOf("<ProcessDataCollection>"), IODD.IndexOf("<UserInterface>") - IODD.IndexOf("<ProcessDataCollection>"))
        ' Restamp is the same step the IODD view test applies before its copy passes CheckCRC. A
        ' changed file without it would be refused as a CRC error.
        IO.File.WriteAllText(IO.Path.Combine(Source, "Simtek-TS100-20240101-IODD1.1.xml"), TestDeviceCatalog.Restamp(IODD))
        ' Only this one file is imported from the source folder.
        Ctg.ImportDeviceTypes(Source, IOLDT_C.CatalogUIInterface.eRange.FromFile, "Simtek-TS100-20240101-IODD1.1.xml")
        Dim D As New clsDevice(Ctg.DeviceType("D_0_0", False), Nothing, 0, Nothing, Device_Interface.eUserRole.Specialist, "en",
                               New Device_Interface.clsMyMaster("", "", "", "", "", 0), Nothing, Nothing)
        Dim View As New ucDevice
        View.open(D, Device_Interface.eUserRole.Specialist, "en", "en", Nothing)
        ' Without process data the Process Data tab is left out, while the parameter tab stays.
        Assert.False(View.TC.TabPages.ContainsKey("TPProcessData"))
        Assert.True(View.TC.TabPages.ContainsKey("TPParameter"))
        ' a changed value, and an index too large for a number in the Generic tab
        View.ConditionChanged(64, 0, False)
        View.UcGeneric1.tbWriteIndex.Text = "99999999999"
        Assert.Equal("0", View.UcGeneric1.tbWriteIndex.Text)
    End Sub

    <Fact>
    Public Sub CollapsedHeaderHidesOnlyItsOwnGroup()
        Dim Table As New ucStructuredTable
        Table.open(Nothing, False, Nothing, Nothing, Nothing)
        ' Levels 0, 1, 2, 1, 2 make two level-1 headers, each with one level-2 child.
        For Each Level In {0, 1, 2, 1, 2}
            Table.AddRow(New ucStructuredTable.clsRow(Nothing) With {.HeaderName = "H", .Level = Level, .isHeader = True})
        Next
        ' Row 1 is the first level-1 header.
        Table.PutCollapsedRows({1})
        ' Only row 2, the collapsed header's child, is hidden. The header itself, the root, and
        ' the second group with its child all stay visible.
        Assert.Equal({True, True, False, True, True}, Table.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(R) R.Visible).ToArray)
    End Sub

    <Fact>
    Public Sub UserRoleChangeGivesTheRolesMenus()
        ' Port 0 holds the device that the view opens for.
        Open(0)
        Assert.True(Views(Of ucDevice)("TPDevice").TC.TabPages.ContainsKey("TPParameter"))
        ' The role is changed the way a user would change it, through the combo box's selected
        ' item.
        Main.cbUserRole.SelectedItem = Device_Interface.eUserRole.Observer.ToString
        ' The device view is looked up again after the role change instead of reusing the earlier
        ' reference.
        Dim View As ucDevice = Views(Of ucDevice)("TPDevice")
        Assert.True(View.TC.TabPages.ContainsKey("TPIdentification"))
        ' An Observer gets the Identification tab but no Parameter tab.
        Assert.False(View.TC.TabPages.ContainsKey("TPParameter"))
        Main.Close()
    End Sub

    <Fact>
    Public Sub WrongDeviceOnThePortMarksTheDeviceView()
        Open(2)     ' the simulated master has TS10 there
        ' Before going online, the parameter table is not marked.
        Assert.False(Views(Of ucDevice)("TPDevice").ucST_Par.WrongDevice)
        Views(Of ucMaster)("TPMaster").GoOnline()
        ' The mark is awaited with TestMasterView.Until rather than checked at once.
        Assert.True(TestMasterView.Until(Function() Views(Of ucDevice)("TPDevice").ucST_Par.WrongDevice))
        Main.Close()
    End Sub

    <Fact>
    Public Sub TypedParameterIsWrittenAfterAComboCell()
        Open(0)
        Views(Of ucMaster)("TPMaster").GoOnline()
        ' ViewedDevice is a private field, read by reflection and cast to Device_Interface.
        Dim D = CType(GetType(frmMain).GetField("ViewedDevice", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(Main), IOLDT_D.Device_Interface)
        ' The test waits for the device to be connected before editing the grid.
        Assert.True(TestMasterView.Until(Function() D.DCI.IOL_GetCommState = CI.eDeviceConnected.Connected))
        Dim Grid As DataGridView = Views(Of ucDevice)("TPDevice").ucST_Par.DGV
        ' Finds the first row whose HeaderName contains Name and returns its Value cell.
        Dim Cell = Function(Name As String) Grid.Rows.Cast(Of DataGridViewRow).First(Function(R) CStr(R.Cells("HeaderName").Value).Contains(Name)).Cells("Value")
        ' A refusal's message box is closed, so that the test fails instead of waiting.
        Dim Closer As New Timer With {.Interval = 200, .Enabled = True}
        ' Every tick closes each modal form that is open at that moment.
        AddHandler Closer.Tick, Sub() Application.OpenForms.Cast(Of Form).Where(Function(F) F.Modal).ToList.ForEach(Sub(F) F.Close())
        ' The Mode combo cell is made current before the Setpoint cell, which is the order this
        ' test is about.
        Grid.CurrentCell = Cell("Mode")
        Grid.CurrentCell = Cell("Setpoint")
        Grid.BeginEdit(True)
        Grid.EditingControl.Text = "200"
        ' EndEdit commits the typed text, after which the value is awaited in the simulated
        ' device.
        Grid.EndEdit()
        Dim Device = clsSimulation.Masters(0).Ports(0).Device
        ' The simulated store keeps index 64 under "64.0". The 16-bit setpoint 200 arrives as the
        ' bytes 0 and 200.
        Assert.True(TestMasterView.Until(Function() Device.Store("64.0").SequenceEqual({0, 200})))
        ' opened offline, the view hides the device commands; opened again online, as a changed
        ' process data layout does, it shows them
        Dim View As ucDevice = Views(Of ucDevice)("TPDevice")
        Assert.False(View.UcCommon1.cmdOperate.Visible)
        View.open(D, Device_Interface.eUserRole.Specialist, "en", "en", Nothing)
        Assert.True(View.UcCommon1.cmdOperate.Visible)
        ' The timer is disposed before the window closes.
        Closer.Dispose()
        Main.Close()
    End Sub
End Class
