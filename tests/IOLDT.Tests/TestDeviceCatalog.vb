Imports IOLDT_C
Imports IOLDT_DC
Imports IOLDT_IODI.iIODI
Imports Xunit

''' <summary>
''' Tests for importing IODDs into the device catalog, walking and deleting its types, and resolving
''' a type's contents.
''' </summary>
Public Class TestDeviceCatalog
    ''' <summary>
    ''' The two test IODDs, one for each IODD revision.
    ''' </summary>
    Private Const V11 As String = "Simtek-TS100-20240101-IODD1.1.xml"
    Private Const V101 As String = "Simtek-TS10-20240101-IODD1.0.1.xml"

    ' A fresh catalog folder and a source folder with both IODDs and the variant picture.
    Friend Shared Function NewCatalog(ByRef Source As String) As clsDeviceCatalog
        ' TempFile is called only to get a fresh folder; deleting its file leaves the catalog
        ' folder empty.
        vPathToDevices = IO.Path.GetDirectoryName(TestIODD.TempFile("x", ""))
        IO.File.Delete(IO.Path.Combine(vPathToDevices, "x"))
        ' The source folder gets both IODDs and a 4×4 PNG under the picture name that the import
        ' copies along.
        Source = IO.Path.GetDirectoryName(TestIODD.TempFile(V11, IO.File.ReadAllText(TestIODD.Data(V11))))
        IO.File.Copy(TestIODD.Data(V101), IO.Path.Combine(Source, V101))
        Using b As New Bitmap(4, 4)
            b.Save(IO.Path.Combine(Source, "Simtek-TS100-pic.png"), Imaging.ImageFormat.Png)
        End Using
        ' Created after vPathToDevices is set, so the new catalog reads the empty folder.
        Return New clsDeviceCatalog
    End Function

    ' The IODD text with its stamp crc computed anew (clsCRC's rule: the crc over the file without its value).
    Friend Shared Function Restamp(ByVal IODD As String) As String
        ' Clears any crc value first, so the checksum is taken over the file without its value.
        IODD = Text.RegularExpressions.Regex.Replace(IODD, "crc=""\d*""", "crc=""""")
        ' UTF-8 without a byte order mark, so the bytes hashed are the text alone.
        Dim Bytes() As Byte = New Text.UTF8Encoding(False).GetBytes(IODD)
        Return IODD.Replace("crc=""""", "crc=""" & New clsCRC().CRC32(Bytes, 0, Bytes.Length) & """")
    End Function

    <Fact>
    Public Sub ImportWalkAndDelete()
        Dim Source As String = Nothing
        Dim Ctg As CatalogUIInterface = NewCatalog(Source)
        ' One changed character without a new stamp no longer matches the stored crc.
        Dim Broken As String = IO.Path.GetDirectoryName(TestIODD.TempFile(V11, IO.File.ReadAllText(TestIODD.Data(V11)).Replace("Test sensors", "Test sensorS")))
        Assert.Equal(clsErr.Code.CRCError, Ctg.ImportDeviceTypes(Broken, CatalogUIInterface.eRange.Selected, V11))
        ' A failed import copies nothing into the catalog folder.
        Assert.False(IO.File.Exists(IO.Path.Combine(vPathToDevices, V11)))
        ' FromDir imports every IODD of the folder, copying the picture as well.
        Assert.Equal(clsErr.Code.NoError, Ctg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromDir))
        Assert.True(IO.File.Exists(IO.Path.Combine(vPathToDevices, "Simtek-TS100-pic.png")))

        Dim Key As String = "D_0"
        Dim Found As New List(Of CatalogUIInterface.clsCatalogInfo)
        ' GetCatalogInfoDeviceType advances Key by reference to the next type and sets it to ""
        ' after the last one, so each type is collected once.
        Do
            Found.Add(Ctg.GetCatalogInfoDeviceType(Key))
        Loop Until Key = ""
        Assert.Equal(2, Found.Count)
        Dim TS100 = Found.Single(Function(f) f.DeviceName = "TS100")
        Assert.Equal("Test sensors", TS100.DeviceFamily)
        Assert.Equal("TS100 temperature sensor", TS100.DeviceVariant(0).Name)
        Assert.NotNull(TS100.DeviceVariant(0).Picture)
        Assert.Equal(eIOLRevision.V11, TS100.IOLCommNetworkProfile.IOLRevision)
        Assert.Equal("TS10 level sensor", Found.Single(Function(f) f.DeviceName = "TS10").DeviceVariant(0).Name)

        ' Keys follow the order of the walk, so TS100's position in Found gives its D_ key.
        Dim ix As Integer = Found.IndexOf(TS100)
        ' Deleting a type removes its IODD and its picture from the catalog folder.
        Assert.True(Ctg.DeleteDeviceType("D_" & ix & "_0"))
        Assert.False(IO.File.Exists(IO.Path.Combine(vPathToDevices, V11)))
        Assert.False(IO.File.Exists(IO.Path.Combine(vPathToDevices, "Simtek-TS100-pic.png")))
        Key = "D_0"
        Assert.Equal("TS10", Ctg.GetCatalogInfoDeviceType(Key).DeviceName)
        ' Only one type is left, so the walk ends after it.
        Assert.Equal("", Key)
        ' a new catalog reads the folder again
        Key = "D_0"
        ' A new catalog built over the same folder sees the deletion too.
        Assert.Equal("TS10", New clsDeviceCatalog().GetCatalogInfoDeviceType(Key).DeviceName)
        Assert.Equal("", Key)
    End Sub

    <Fact>
    Public Sub DeviceTypeResolvesNamesTypesAndMenus()
        Dim Source As String = Nothing
        Dim Ctg As clsDeviceCatalog = NewCatalog(Source)
        ' FromFile imports just the named IODD, so it is the only type and its key is D_0_0.
        Ctg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromFile, V11)
        Dim DT As clsDeviceType = Ctg.DeviceType("D_0_0", False)
        Dim F = DT.ProfileBody.DeviceFunction
        Assert.Equal("Sensors for tests", DT.ProfileBody.DeviceIdentity.VendorText)
        Assert.Equal(V11, DT.UsedIODD)

        Dim Setpoint = F.GetVariable("V_Setpoint")
        Assert.Equal("Setpoint", Setpoint.Name)
        Assert.Equal(clsDeviceType.eComplexDataType.SimpleDatatype, Setpoint.Datatype.ComplexDataTypeT)
        Assert.Equal(clsDeviceType.eSimpleDataTypeT.UIntegerT, Setpoint.Datatype.SimpleDataType.SimpleDataTypeT)
        Assert.Equal("1000", Setpoint.Datatype.SimpleDataType.ValueRange(0).upperValue)
        ' The second single value of V_Mode.
        Assert.Equal("On", F.GetVariable("V_Mode").Datatype.SimpleDataType.SingleValue(1).Name)
        ' standard variables: index, name, and only the commands the IODD names
        Assert.Equal(16, F.GetVariable("V_VendorName").index)
        Assert.Equal("Vendor Name", F.GetVariable("V_VendorName").Name)
        Assert.Equal(64 * 8, F.GetVariable("V_VendorName").Datatype.bitLength)
        Dim Cmd = F.GetVariable("V_SystemCommand").Datatype.SimpleDataType.SingleValue
        ' Single also checks that exactly one command is listed.
        Assert.Equal("Restore factory settings", Cmd.Single().Name)
        ' Record items are looked up by variable id and subindex; subindex 6 lies at bit offset
        ' 80.
        Assert.Equal("RevisionID", F.GetRecordItem("V_DirectParameters_1", 5).Name)
        Assert.Equal(80, F.GetRecordItem("V_DirectParameters_1", 6).bitOffset)

        ' process data layout
        Dim PDIn = F.ProcessDataCollection(0).ProcessDataIn
        Assert.Equal(clsDeviceType.eComplexDataType.RecordT, PDIn.Datatype.ComplexDataTypeT)
        Assert.Equal("Temperature", PDIn.Datatype.RecordItem(0).Name)
        Assert.Equal(1, PDIn.Datatype.RecordItem(0).bitOffset)
        Assert.Equal(14, PDIn.Datatype.RecordItem(0).SimpleDatatype.bitLength)
        ' Lookup by variable type, index and subindex: subindex 2 of the input data is a boolean.
        Assert.Equal(clsDeviceType.eSimpleDataTypeT.BooleanT, F.GetSimpleDataType(clsDeviceType.eVarType.PD_in, 0, 2).SimpleDataTypeT)
        Assert.Equal(clsDeviceType.eSimpleDataTypeT.UIntegerT, F.GetSimpleDataType(clsDeviceType.eVarType.ProcessDataOut, 0, 0).SimpleDataTypeT)
        ' An index the IODD does not define gives Nothing.
        Assert.Null(F.GetSimpleDataType(clsDeviceType.eVarType.Parameter, 99, 0))

        ' menus and role menu sets
        Dim Param = F.UserInterface.MenuCollection.Single(Function(m) m.id = F.UserInterface.SpecialistRoleMenuSet.parameterMenuId)
        Assert.Equal("Parameter", Param.Name)
        Assert.Equal("V_Setpoint", Param.UIRef(0).variableId)
        Assert.Equal("°C", Param.UIRef(0).unit.Abbr)
        ' A reference without a unit has an empty abbreviation rather than Nothing.
        Assert.Equal("", Param.UIRef(1).unit.Abbr)
        ' A menu id the role set does not name is Nothing.
        Assert.Null(F.UserInterface.SpecialistRoleMenuSet.observationMenuId)
        Assert.Null(F.UserInterface.ObserverRoleMenuSet.parameterMenuId)

        ' connection: wires 5 to 9 are not in the IODD
        Dim C = DT.GetConnection(0)
        Assert.Equal(clsIODD.eWireFunction.CQ, C.Wire4.wireFunction)
        ' Wires the IODD leaves out are reported as Reserved.
        Assert.Equal(clsIODD.eWireFunction.Reserved, C.Wire5.wireFunction)
        ' The standard error and event lists are held by the catalog, not by a single device type.
        Assert.Contains(Ctg.StdErrorCollection, Function(e) e.additionalCode = &H11 And e.Name = "Index not available")
        Assert.Contains(Ctg.StdEventCollection, Function(e) e.code = &HFF91)
        ' A key with no type behind it gives Nothing.
        Assert.Null(Ctg.DeviceType("D_7_0", False))
    End Sub
End Class
