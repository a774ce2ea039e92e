Imports IOLDT_C
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_DC
Imports IOLDT_IODI.iIODI
Imports Xunit

''' <summary>
''' Reads the two IODD files of the test data folder, and edited copies of them, through clsIODD.
''' </summary>
Public Class TestIODD
    ''' <summary>
    ''' These hold paths only. Each test reads the files itself; edits go to copies made with
    ''' TempFile, never to these files.
    ''' </summary>
    Private Shared ReadOnly V11 As String = Data("Simtek-TS100-20240101-IODD1.1.xml")
    Private Shared ReadOnly V101 As String = Data("Simtek-TS10-20240101-IODD1.0.1.xml")

    Friend Shared Function Data(ByVal Name As String) As String
        ' Files ending in "-IOLM1.3.xml" sit directly in the output folder, and all others in its
        ' data subfolder. Data only builds the path and never checks that it exists, which the
        ' FileNotFound case relies on.
        If Name.EndsWith("-IOLM1.3.xml") Then Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name)
        Return IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", Name)
    End Function

    ' Writes Text as a new file in a fresh folder and gives its path.
    Friend Shared Function TempFile(ByVal Name As String, ByVal Text As String) As String
        ' A new GUID per call, in the "N" form without hyphens, gives every call its own folder.
        ' Tests can therefore reuse file names such as "x" without overwriting one another.
        Dim Folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "IOLDT_" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Folder)
        Dim p As String = IO.Path.Combine(Folder, Name)
        IO.File.WriteAllText(p, Text)
        Return p
    End Function

    Private Shared Function Txt(ByVal IODD As clsIODD, ByVal TextId As String, Optional ByVal L As clsText.e_Language = clsText.e_Language.en) As String
        ' Looks the text id up in this IODD's external texts only, in English unless another
        ' language is given.
        Return xLib.GetInternationalText(TextId, L, IODD.ExternalTextCollection)
    End Function

    <Fact>
    Public Sub FullReadOfV11()
        Dim IODD As New clsIODD
        ' True asks for a full read; the quick scan test passes False.
        Assert.Equal(clsErr.Code.NoError, IODD.ReadIODD(V11, True))
        Assert.Equal(eIOLRevision.V11, IODD.IOLCommNetProfile.IOLRevision)
        With IODD.ProfileBody
            Assert.Equal(1000, .DeviceIdentity.vendorId)
            Assert.Equal(4097, .DeviceIdentity.deviceId)
            Assert.Equal("TS100 temperature sensor", Txt(IODD, .DeviceIdentity.DeviceVariantCollection(0).Name.textId))
            Dim v = .DeviceFunction.VariableCollection.Variable(0)
            ' Index 64 is the setpoint variable that the master tests upload as "100" and then
            ' write.
            Assert.Equal(64, CInt(v.index))
            Assert.Equal(clsIODD.eDataTypeT.UIntegerT, v.Datatype.xsitype)
            Assert.Equal(16, v.Datatype.bitLength)
            Assert.Equal("Schaltpunkt", Txt(IODD, v.Name.textId, clsText.e_Language.de))
            ' the "ja" language is no e_Language: kept, never chosen, the primary text stands
            Assert.Equal("Setpoint", Txt(IODD, v.Name.textId, clsText.e_Language.fr))
            ' The second variable's datatype lists two single values.
            Assert.Equal(2, .DeviceFunction.VariableCollection.Variable(1).Datatype.SingleValue.Length)
            Dim pdIn = .DeviceFunction.ProcessDataCollection(0).ProcessDataIn
            Assert.Equal(2, pdIn.Datatype.RecordItem.Length)
            Assert.Equal(2, .DeviceFunction.UserInterface.MenuCollection.Length)
        End With
        ' The baud rate is kept as its text from the file, not as a number.
        Assert.Equal("COM2", IODD.CommNetworkProfile.TransportLayers.PhysicalLayer.baudrate)
        Assert.Equal(clsIODD.eWireFunction.CQ, IODD.CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(0).Wire4.wireFunction)
    End Sub

    <Fact>
    Public Sub FullReadOfV101TakesItsOwnNames()
        Dim IODD As New clsIODD
        Assert.Equal(clsErr.Code.NoError, IODD.ReadIODD(V101, True))
        ' The 1.0.1 file maps to the V10 revision enum, while its text form reads "V1.0".
        Assert.Equal(eIOLRevision.V10, IODD.IOLCommNetProfile.IOLRevision)
        Assert.Equal("V1.0", IODD.IOLCommNetProfile.IOLRevTxt)
        Assert.Equal("TS10 level sensor", Txt(IODD, IODD.ProfileBody.DeviceIdentity.DeviceVariantCollection(0).Name.textId))
        Assert.Equal("V_DirectParameters_1", IODD.ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.id)
        Assert.Equal("COM2", IODD.CommNetworkProfile.TransportLayers.PhysicalLayer.baudrate)
    End Sub

    <Fact>
    Public Sub QuickScanReadsIdentityOnly()
        Dim IODD As New clsIODD
        ' With False only identity and stamp are read. The variable list stays Nothing, yet the
        ' stamp's crc is still filled in.
        Assert.Equal(clsErr.Code.NoError, IODD.ReadIODD(V11, False))
        Assert.Equal(4097, IODD.ProfileBody.DeviceIdentity.deviceId)
        Assert.Equal("TS100 temperature sensor", Txt(IODD, IODD.ProfileBody.DeviceIdentity.DeviceVariantCollection(0).Name.textId))
        Assert.Null(IODD.ProfileBody.DeviceFunction.VariableCollection.Variable)
        Assert.Equal(2698541079UI, IODD.Stamp.crc)
    End Sub

    <Fact>
    Public Sub RefusedFiles()
        Dim IODD As New clsIODD
        ' One changed letter in a text, with the stamp left as it is, makes the stamp's CRC no
        ' longer match.
        Dim Broken As String = IO.File.ReadAllText(V11).Replace("TS100 temperature sensor", "TS100 temperature sensoR")
        Assert.Equal(clsErr.Code.CRCError, IODD.ReadIODD(TempFile("broken.xml", Broken), True))
        ' The namespace gets a revision year that no reader knows. Stamp is renamed as in every
        ' edited copy here, so the file is refused for its revision and not for its CRC.
        Dim Unknown As String = IO.File.ReadAllText(V101).Replace("IODD/2009/11", "IODD/2001/01").Replace("Stamp", "NoStamp")
        Assert.Equal(clsErr.Code.UnknownIOLinkRevision, IODD.ReadIODD(TempFile("unknown.xml", Unknown), False))
        ' The path is built, but no such file exists.
        Assert.Equal(clsErr.Code.FileNotFound, IODD.ReadIODD(Data("none.xml"), False))
    End Sub

    <Fact>
    Public Sub EachConnectionAndLanguageReadsItsOwnElements()
        ' The added connection follows the existing one and has two ProductRef elements of its
        ' own.
        Dim Two As String = IO.File.ReadAllText(V11).Replace("Stamp", "NoStamp").Replace("</Connection>",
            "</Connection><Connection xsi:type=""M12-4ConnectionT""><ProductRef productId=""TS100"" /><ProductRef productId=""TS100-B"" /></Connection>")
        Dim IODD As New clsIODD
        Assert.Equal(clsErr.Code.NoError, IODD.ReadIODD(TempFile("two.xml", Two), True))
        ' The first connection gets only its own ProductRef, so no element of the second
        ' connection is added to it.
        Assert.Equal({"TS100"}, IODD.CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(0).ProductRef)
        Assert.Equal({"TS100", "TS100-B"}, IODD.CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(1).ProductRef)
        Dim Doc As String = "<ExternalTextDocument><Language xml:lang=""it""><Text id=""TI_X"" value=""Punto"" /></Language>" &
            "<Language xml:lang=""es""><Text id=""TI_X"" value=""Punto de ajuste"" /></Language></ExternalTextDocument>"
        ' Counts the languages already read from the IODD; the document's two languages are
        ' appended after them.
        Dim n As Integer = IODD.ExternalTextCollection.Language.Length
        Assert.Equal(clsErr.Code.NoError, IODD.ReadExternalTextDocument(Text.Encoding.UTF8.GetBytes(Doc), 0))
        ' "it" lands at n and "es" at n + 1, in document order.
        Assert.Equal(clsText.e_Language.es, IODD.ExternalTextCollection.Language(n + 1).xmllang)
        ' The appended Spanish text is found by the same lookup as the IODD's own texts.
        Assert.Equal("Punto de ajuste", Txt(IODD, "TI_X", clsText.e_Language.es))
    End Sub

    <Fact>
    Public Sub VendorProfileKeepsTheRevision()
        ' Two read-only string variables at indices 16000 and 16001 are put before the setpoint
        ' variable. Their default values carry the profile text and "IO-Link wireless".
        Dim Wireless As String = IO.File.ReadAllText(V11).Replace("Stamp", "NoStamp").Replace("<Variable id=""V_Setpoint""",
            "<Variable id=""V_P0"" index=""16000"" accessRights=""ro"" defaultValue=""CommNetProfile""><Datatype xsi:type=""StringT"" fixedLength=""16"" encoding=""UTF-8"" /><Name textId=""TI_Off"" /></Variable>" &
            "<Variable id=""V_P1"" index=""16001"" accessRights=""ro"" defaultValue=""IO-Link wireless""><Datatype xsi:type=""StringT"" fixedLength=""16"" encoding=""UTF-8"" /><Name textId=""TI_Off"" /></Variable>" &
            "<Variable id=""V_Setpoint""")
        Dim IODD As New clsIODD
        ' A quick scan is enough for the profile to be found.
        Assert.Equal(clsErr.Code.NoError, IODD.ReadIODD(TempFile("wireless.xml", Wireless), False))
        Assert.Equal(eIOLCommNetProfile.IOLinkWireless, IODD.IOLCommNetProfile.CommNetProfile)
        ' The wireless profile does not change the IO-Link revision read from the file.
        Assert.Equal(eIOLRevision.V11, IODD.IOLCommNetProfile.IOLRevision)
    End Sub
End Class
