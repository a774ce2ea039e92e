Imports IOLDT_C
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_IODI.iIODI
Imports IOLDT_MC
Imports Xunit

Public Class TestMasterCatalog
    Friend Const SIM4 As String = "Simtek-SIM4-20240101-IOLM1.3.xml"

    ' A fresh master catalog folder holding the simulated master type.
    Friend Shared Function NewCatalog() As clsMasterCatalog
        clsMasterCatalog.vPathToMasters = IO.Path.GetDirectoryName(TestIODD.TempFile("x", ""))
        ' The placeholder "x" is deleted so the folder holds only what the import writes, which
        ' lets ImportWalkLookUpAndDelete expect an empty folder after deleting the one master
        ' type.
        IO.File.Delete(IO.Path.Combine(clsMasterCatalog.vPathToMasters, "x"))
        Dim Ctg As New clsMasterCatalog
        ' The return code is not checked here; importing the same SIM4 file a second time is
        ' expected to give UpdateRequired, because the type is already in the catalog.
        Ctg.ImportDeviceTypes(IO.Path.GetDirectoryName(TestIODD.Data(SIM4)), CatalogUIInterface.eRange.Selected, SIM4)
        Return Ctg
    End Function

    ''' <summary>
    ''' Builds the device side of a connectivity check: a comm profile with an IO-Link revision and,
    ''' for technology interfaces, a technology name, which is empty by default.
    ''' </summary>
    Private Shared Function Device(ByVal Profile As eIOLCommNetProfile, ByVal Rev As eIOLRevision, Optional ByVal Technology As String = "") As clsIOLCommNetProfile
        Return New clsIOLCommNetProfile(Profile, Technology) With {.IOLRevision = Rev}
    End Function

    <Fact>
    Public Sub ImportWalkLookUpAndDelete()
        Dim Ctg As clsMasterCatalog = NewCatalog()
        Dim UI As CatalogUIInterface = Ctg
        Assert.Equal(clsErr.Code.UpdateRequired, UI.ImportDeviceTypes(IO.Path.GetDirectoryName(TestIODD.Data(SIM4)), CatalogUIInterface.eRange.Selected, SIM4))
        ' An IODD, which describes a device rather than a master, is refused with XMLContentError.
        Assert.Equal(clsErr.Code.XMLContentError, UI.ImportDeviceTypes(IO.Path.GetDirectoryName(TestIODD.Data("x.xml")), CatalogUIInterface.eRange.FromFile, "Simtek-TS10-20240101-IODD1.0.1.xml"))
        ' Key is passed to GetCatalogInfoDeviceType by reference, and the test expects it to be
        ' emptied by the call.
        Dim Key As String = "M_0"
        Dim Info = UI.GetCatalogInfoDeviceType(Key)
        Assert.Equal("", Key)
        Assert.Equal("Simtek Automation", Info.VendorName)
        Assert.Equal("PROFINET", Info.FBCommNetworkProfile.Text)
        Assert.Equal("SIM-4 IO-Link Master", Info.DeviceVariant(0).Name)
        Assert.True(Info.StandAloneModeSupported)

        Dim MT As clsMasterType = Ctg.GetMasterType(1000, 4660)
        Assert.Same(MT, Ctg.GetMasterType("M_0_0"))
        Assert.Null(Ctg.GetMasterType(1000, 1))
        Assert.Equal(eFBCommNetProfile.PROFINET_IO, MT.FieldbusInterface.type)
        Assert.Equal(clsMasterType.eMasterToolCommunicationType.IOLCall, MT.FieldbusInterface.MasterToolCommunication.type)
        Assert.Equal("V2", MT.FieldbusInterface.MasterToolCommunication.revision)
        ' a new catalog reads its folder
        Assert.Equal("SIM-4 IO-Link Master", New clsMasterCatalog().GetMasterType("M_0").GetDeviceName)

        ' Deleting by key removes the type from this catalog's lookups and deletes its file from
        ' vPathToMasters.
        Assert.True(UI.DeleteDeviceType("M_0_0"))
        Assert.Null(Ctg.GetMasterType(1000, 4660))
        Assert.Empty(IO.Directory.GetFiles(clsMasterCatalog.vPathToMasters))
    End Sub

    <Fact>
    Public Sub PortsModesAndConnectivity()
        Dim MT As clsMasterType = NewCatalog().GetMasterType("M_0")
        ' Port index 2, the third port, maps to module 1, channel 0. Index 4 is past the last port
        ' and comes back with ModuleIndex -1 instead of throwing.
        Dim Ix = MT.GetModuleChannelIndex(2)
        Assert.Equal(1, Ix.ModuleIndex)
        Assert.Equal(0, Ix.ChannelIndex)
        Assert.Equal(-1, MT.GetModuleChannelIndex(4).ModuleIndex)
        Dim Port1 = MT.IOModules(0).IOModuleType.IOChannels(0)
        Assert.Equal("Port 1", Port1.name)
        ' The modes keep the order of the description. The two SIO_INPUT entries differ only in
        ' modeDetails, and the second one is INVERT.
        Assert.Equal(New String() {"IOLINK_OP", "SIO_INPUT", "SIO_INPUT", "SIO_OUTPUT", "NC"}, Port1.IOFunction.Select(Function(f) f.mode).ToArray)
        Assert.Equal("INVERT", Port1.IOFunction(2).modeDetails)

        Dim V11 = Device(eIOLCommNetProfile.IOLink, eIOLRevision.V11)
        Dim Port3 = MT.IOModules(1).IOModuleType.IOChannels(0).Physics
        Dim Port4 = MT.IOModules(1).IOModuleType.IOChannels(1).Physics
        ' Port 1 accepts wired IO-Link devices of both V1.0 and V1.1, port 3 only V1.0, and port 4
        ' only wireless ones. A technology-interface device fits none of them.
        Assert.True(MT.CheckConnectivity(Port1.Physics, V11))
        Assert.True(MT.CheckConnectivity(Port1.Physics, Device(eIOLCommNetProfile.IOLink, eIOLRevision.V10)))
        Assert.False(MT.CheckConnectivity(Port3, V11))
        Assert.True(MT.CheckConnectivity(Port3, Device(eIOLCommNetProfile.IOLink, eIOLRevision.V10)))
        Assert.False(MT.CheckConnectivity(Port4, V11))
        Assert.True(MT.CheckConnectivity(Port4, Device(eIOLCommNetProfile.IOLinkWireless, eIOLRevision.V11)))
        Assert.False(MT.CheckConnectivity(Port1.Physics, Device(eIOLCommNetProfile.IOLinkWireless, eIOLRevision.V11)))
        Assert.False(MT.CheckConnectivity(Port1.Physics, Device(eIOLCommNetProfile.TechnologyInterfaces, eIOLRevision.V11, "BRS")))
        ' A physics built in code rather than read from the description: a BRS port accepts a
        ' TechnologyInterfaces device whose Technology is also "BRS", but not a plain IO-Link
        ' device.
        Dim BRS As New clsMasterType.clsPhysics With {.CommNetProfile = eIOLCommNetProfile.ICNP_0405_BRS, .Technology = "BRS"}
        Assert.True(MT.CheckConnectivity(BRS, Device(eIOLCommNetProfile.TechnologyInterfaces, eIOLRevision.V11, "BRS")))
        Assert.False(MT.CheckConnectivity(BRS, V11))
    End Sub
End Class
