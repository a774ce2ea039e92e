Imports System.ComponentModel
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_CI
Imports IOLDT_GUI
Imports IOLDT_SIM
Imports Xunit

Public Class TestMasterDiscovery
    ' The simulated masters behind one of an unknown vendor, which the search leaves out of its list.
    <Fact>
    Public Sub SearchActsOnTheMasterOfTheRow()
        Dim Sim As String = IO.File.ReadAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, clsSimulation.SettingsFile))
        Sim = Sim.Replace("<SimulatedMasters>", "<SimulatedMasters><Master vendorId=""2000"" deviceId=""1"" ip=""127.0.0.10"" mask=""255.0.0.0"" mac=""02-00-00-00-00-10"" />")
        clsSimulation.Load(TestIODD.TempFile(clsSimulation.SettingsFile, Sim))
        Dim MCtg = TestMasterCatalog.NewCatalog()
        Dim LLI As New clsSimLLI(False)
        Dim F As New frmMasterDiscovery
        F.Show()
        F.open(eFBCommNetProfile.All, Nothing, LLI, New clsSimLLI(True), Nothing, MCtg)
        Assert.True(TestMasterView.Until(Function() F.DGV.Rows.Count = 2))
        Assert.Equal({"127.0.0.11", "127.0.0.12"}, F.DGV.Rows.Cast(Of DataGridViewRow).Select(Function(r) CStr(r.Cells("DGVC_Address").Value)).ToArray)
        ' the menu and Blink act on the row's own master
        F.DGV.ClearSelection()
        F.DGV.Rows(0).Selected = True
        Dim Opening As New CancelEventArgs
        TestMasterView.Raise(F.CMSDGV, "OnOpening", Opening)
        Assert.False(Opening.Cancel)
        Assert.True(F.CMSDGV_Assign.Available)
        F.CMSDGV_Blink.PerformClick()
        Assert.True(TestMasterView.Until(Function() clsSimulation.Masters(1).BlinkCount = 1))
        Assert.Equal(0, clsSimulation.Masters(0).BlinkCount)
        ' with no row selected the menu does not open
        F.DGV.ClearSelection()
        Opening = New CancelEventArgs
        TestMasterView.Raise(F.CMSDGV, "OnOpening", Opening)
        Assert.True(Opening.Cancel)
        F.Close()
        ' new network parameters that the master refuses change nothing
        Dim C As New frmChangeNetworkParameters
        C.Open(New CI_LLI.clsMasterDiscoveryGet With {.VendorID = "1000", .DeviceID = "4660", .MACAddress = "02-00-00-00-00-99", .IPAddress = "127.0.0.13", .SubnetMask = "255.0.0.0"}, MCtg, LLI)
        C.Show()
        C.tbIP.Text = "127.0.0.14"
        C.cmdChange.PerformClick()
        Assert.True(TestMasterView.Until(Function() Not C.Visible))
        Assert.False(C.NetworkParametersChanged)
        C.Close()
    End Sub
End Class
