Imports IOLDT_C
Imports IOLDT_DC
Imports IOLDT_GUI
Imports IOLDT_MC
Imports IOLDT_P
Imports Xunit

''' <summary>
''' Tests for the catalog view control: deleting types through its tree and applying the filter form
''' to the shown settings.
''' </summary>
Public Class TestCatalogView
    ' Names of the leaves below Nodes.
    Private Shared Function Leaves(ByVal Nodes As TreeNodeCollection) As List(Of String)
        ' Recursive walk in tree order: a node without children is a leaf, so category nodes never
        ' appear and only type keys such as M_0_0 or D_1_0 are collected.
        Dim L As New List(Of String)
        For Each n As TreeNode In Nodes
            If n.Nodes.Count = 0 Then L.Add(n.Name) Else L.AddRange(Leaves(n.Nodes))
        Next
        Return L
    End Function

    ' The catalog view over both test IODDs and three master types.
    Private Shared Function NewView(ByRef DCtg As clsDeviceCatalog, ByRef MCtg As clsMasterCatalog) As ucCatalog
        Dim Source As String = Nothing
        DCtg = TestDeviceCatalog.NewCatalog(Source)
        DCtg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromDir)
        MCtg = TestMasterCatalog.NewCatalog()
        ' TempFile writes the SIM4 description under a new name into a fresh folder, and the next
        ' line puts a second copy beside it; importing that folder with FromDir adds them as
        ' separate master types, and the test below expects three master leaves in all.
        Dim Masters As String = IO.Path.GetDirectoryName(TestIODD.TempFile("Simtek-SIM5-20240101-IOLM1.3.xml", IO.File.ReadAllText(TestIODD.Data(TestMasterCatalog.SIM4))))
        IO.File.Copy(TestIODD.Data(TestMasterCatalog.SIM4), IO.Path.Combine(Masters, "Simtek-SIM6-20240101-IOLM1.3.xml"))
        MCtg.ImportDeviceTypes(Masters, CatalogUIInterface.eRange.FromDir)
        Dim UC As New ucCatalog
        UC.InitializeCatalog(MCtg, DCtg, "", Nothing)
        Return UC
    End Function

    <Fact>
    Public Sub DeleteKeepsTheOtherTypesInTheTree()
        Dim DCtg As clsDeviceCatalog = Nothing, MCtg As clsMasterCatalog = Nothing
        Dim UC As ucCatalog = NewView(DCtg, MCtg)
        ' The project is built over the same two catalogs that the view shows, so ExecuteDelete
        ' changes what the tree is rebuilt from.
        Dim Project As New clsProject(DCtg, MCtg)
        ' The Delete key only raises DeleteRequired; without this handler the key press deletes
        ' nothing.
        AddHandler UC.DeleteRequired, Sub() UC.ExecuteDelete(Project)
        ' Find with True searches nested controls, so the tree is found wherever it sits inside
        ' the view; index 0 takes the first match.
        Dim TV As TreeView = UC.Controls.Find("TVCatalog", True)(0)
        Assert.Equal({"M_0_0", "M_1_0", "M_2_0", "D_0_0", "D_1_0"}, Leaves(TV.Nodes))
        Dim PressDelete = Sub(Node As String)
                              TV.SelectedNode = TV.Nodes.Find(Node, True)(0)
                              ' Raise calls the protected OnKeyDown as a real Delete key press
                              ' would, acting on the node just selected.
                              TestMasterView.Raise(TV, "OnKeyDown", New KeyEventArgs(Keys.Delete))
                          End Sub
        PressDelete("M_1_0")
        ' The keys are renumbered after a delete: the former M_2_0 now appears as M_1_0, so two
        ' master leaves remain.
        Assert.Equal({"M_0_0", "M_1_0", "D_0_0", "D_1_0"}, Leaves(TV.Nodes))
        ' a vendor category deletes every device type below it
        PressDelete(TV.Nodes.Find("D_0_0", True)(0).Parent.Parent.Parent.Name)
        Assert.Equal({"M_0_0", "M_1_0"}, Leaves(TV.Nodes))
        ' NewCatalog pointed vPathToDevices at the catalog folder; after both device types are
        ' gone it holds no file at all.
        Assert.Empty(IO.Directory.GetFiles(vPathToDevices))
    End Sub

    <Fact>
    Public Sub FilterTakesSortAndSupportedMastersFromDefault()
        Dim DCtg As clsDeviceCatalog = Nothing, MCtg As clsMasterCatalog = Nothing
        NewView(DCtg, MCtg)
        Dim UIInfo As New ucCatalog_clsUIInfo(MCtg, DCtg)
        UIInfo.ReadCatalogUIInfoFromXML(New TreeView, "")
        Dim F As New frmCatalogFilter
        ' Button.PerformClick raises Click only when the button can be selected, so the form has
        ' to be visible before cmdApply is clicked.
        F.Show()
        F.Open(UIInfo, MCtg, DCtg)
        F.cbSortBy.SelectedIndex = 1
        F.chkShowAllSupportedMasters.Checked = False
        ' Moving the sort and the supported-masters choice away from their defaults leaves
        ' cbDefault unchecked, so applying stores IsDefault as False.
        Assert.False(F.cbDefault.Checked)
        F.cmdApply.PerformClick()
        Assert.True(UIInfo.SortByFieldbus)
        Assert.False(UIInfo.ShowAllSupportedMasters)
        Assert.False(UIInfo.IsDefault)
    End Sub
End Class
