Imports IOLDT_T
Imports Xunit

''' <summary>
''' Each fact writes a small device description to a fresh temporary file with TestIODD.TempFile and
''' runs the real Import on it, so every case is read from disk as a user's file would be.
''' </summary>
Public Class TestGSD
    <Fact>
    Public Sub DPGSDModulesAndSlots()
        ' Each Module line is followed by its module number on its own line, and that is the
        ' number GetModule takes. The text after ";" on the revision line is a comment that the
        ' parser has to skip.
        Dim GSD As String = TestIODD.TempFile("SIMT1000.gsd",
            "#Profibus_DP" & vbCrLf & "GSD_Revision=5 ; comment" & vbCrLf &
            "Module = ""4 In"" 0x50,0x03" & vbCrLf & "1" & vbCrLf & "EndModule" & vbCrLf &
            "Module = ""2 Out"" 0xA0,0x41" & vbCrLf & "2" & vbCrLf & "Ext_Module_Prm_Data_Len = 3" & vbCrLf & "EndModule" & vbCrLf &
            "Module = ""In/Out"" 0xC0,0x03,0x01" & vbCrLf & "3" & vbCrLf & "EndModule" & vbCrLf &
            "SlotDefinition" & vbCrLf & "Slot(1) = ""Port 1"" 1 1,2,3" & vbCrLf & "Slot(2) = ""Port 2"" 3 3" & vbCrLf & "EndSlotDefinition" & vbCrLf)
        Dim DP As New clsGSDDP
        ' Import takes the path, an empty second argument and False, and reports success as True.
        Assert.True(DP.Import(GSD, "", False))
        Assert.Equal(3, DP.Modules.Length)
        ' Module 1 has header 0x50 and length byte 0x03, and its input size is that length plus
        ' one: 3 + 1 = 4.
        Assert.Equal(4, CInt(DP.GetModule(1).NbOfInputData))
        Assert.Equal(4, CInt(DP.GetModule(2).NbOfOutputData))   ' words: (1 + 1) * 2
        Assert.Equal(3, DP.GetModule(2).ExtParDataLen)
        ' Module 3's 0xC0 header is followed by two length bytes, outputs first. So 0x03 gives 3 +
        ' 1 = 4 outputs and 0x01 gives 1 + 1 = 2 inputs.
        Assert.Equal(2, CInt(DP.GetModule(3).NbOfInputData))
        Assert.Equal(4, CInt(DP.GetModule(3).NbOfOutputData))
        ' An undefined module number gives back an entry with no name rather than an exception.
        Assert.Null(DP.GetModule(9).Name)
        Dim Slots = DP.GetSlotDefinition()
        Assert.Equal(2, Slots.Length)
        Assert.Equal("Port 2", Slots(1).Name)
        ' The first number after the slot's quoted name is its default module, and the comma list
        ' after it is the set of modules allowed there. So slot 2 takes module 3 by default.
        Assert.Equal(3UL, Slots(1).Default_Module)
        Assert.Equal(New ULong() {1, 2, 3}, Slots(0).Modules)
        ' A module name without quotes makes the whole import fail.
        Assert.False(DP.Import(TestIODD.TempFile("bad.gsd", "Module = 4 In 0x50,0x03" & vbCrLf & "1" & vbCrLf & "EndModule" & vbCrLf), "", False))
    End Sub

    <Fact>
    Public Sub GSDMLModulesSlotsAndAttributes()
        Dim GSDML As String = TestIODD.TempFile("GSDML-V2.3-Simtek-Master-20240101.xml",
            "<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<ISO15745Profile><ProfileBody><DeviceIdentity VendorID=""0x1000"" DeviceID=""0x0042""><VendorName Value=""Simtek Automation""/></DeviceIdentity>" &
            "<ApplicationProcess><DeviceAccessPointList><DeviceAccessPointItem ID=""DAP1"">" &
            "<UseableModules><ModuleItemRef ModuleItemTarget=""M1"" AllowedInSlots=""1..2""/><ModuleItemRef ModuleItemTarget=""M2"" AllowedInSlots=""2 4..5""/></UseableModules>" &
            "<Graphics><GraphicItemRef Type=""DeviceSymbol"" GraphicItemTarget=""G1""/></Graphics></DeviceAccessPointItem></DeviceAccessPointList>" &
            "<ModuleList><ModuleItem ID=""M1"" ModuleIdentNumber=""0x00000011""><ModuleInfo><Name TextId=""T_M1""/></ModuleInfo>" &
            "<VirtualSubmoduleList><VirtualSubmoduleItem><IOData><Input><DataItem Length=""4""/></Input></IOData></VirtualSubmoduleItem></VirtualSubmoduleList></ModuleItem>" &
            "<ModuleItem ID=""M2"" ModuleIdentNumber=""0x00000012""><ModuleInfo><Name TextId=""T_M2""/></ModuleInfo>" &
            "<VirtualSubmoduleList><VirtualSubmoduleItem><IOData><Output><DataItem Length=""2""/></Output></IOData></VirtualSubmoduleItem></VirtualSubmoduleList></ModuleItem></ModuleList>" &
            "<GraphicsList><GraphicItem ID=""G1"" GraphicFile=""GSDML-Simtek-Master""/></GraphicsList>" &
            "<ExternalTextList><PrimaryLanguage><Text TextId=""T_M1"" Value=""4 In ""/><Text TextId=""T_M2"" Value=""2 Out""/></PrimaryLanguage></ExternalTextList>" &
            "</ApplicationProcess></ProfileBody></ISO15745Profile>")
        Dim PN As New clsGSDPN
        ' The .gsd path next to the written file was never created, and Import gives False instead
        ' of throwing.
        Assert.False(PN.Import(IO.Path.ChangeExtension(GSDML, ".gsd"), "", False))
        Assert.True(PN.Import(GSDML, "", False))
        Assert.Equal("Simtek Automation", PN.GetAttribute("vendor_name"))
        Assert.Equal("0x0042", PN.GetAttribute("DeviceID"))
        ' Bitmap_Device comes from the GraphicItemRef of type DeviceSymbol, which is resolved
        ' through its target G1 to the GraphicFile value.
        Assert.Equal("GSDML-Simtek-Master", PN.GetAttribute("Bitmap_Device"))
        ' GetModule takes the ModuleIdentNumber, here 0x00000011 = 17. The name comes from the
        ' text list with its trailing blank cut off.
        Assert.Equal("4 In", PN.GetModule(17).Name)
        Assert.Equal(2, CInt(PN.GetModule(18).NbOfOutputData))
        Dim Slots = PN.GetSlotDefinition()
        ' AllowedInSlots ranges are expanded and merged over all modules. "1..2" and "2 4..5" give
        ' slots 1, 2, 4 and 5, each listed once and in order.
        Assert.Equal(New Integer() {1, 2, 4, 5}, Slots.Select(Function(s) s.Slot).ToArray())
        ' Slot 2 is named in both modules' ranges, so it lists both 17 and 18.
        Assert.Equal(New ULong() {17, 18}, Slots(1).Modules)
        Assert.Equal(New ULong() {18}, Slots(2).Modules)
    End Sub

    <Fact>
    Public Sub DPSnippetHandsEachModuleOutOnce()
        ' Both modules carry the same number 7, and there is no header or slot part. The ";" line
        ' between them must be skipped.
        Dim Snippet As String = TestIODD.TempFile("snippet.gsd",
            "Module = ""Port A"" 0x50, 0x01" & vbCrLf & "7" & vbCrLf & "Ext_User_Prm_Data_Const(0) = 0x01, 0x02" & vbCrLf & "EndModule" & vbCrLf &
            "; second" & vbCrLf & "Module = ""Port B"" 0xC0, 0x41, 0x00" & vbCrLf & "7" & vbCrLf & "EndModule" & vbCrLf)
        Dim S As New clsDPSnippet
        Assert.True(S.Import(Snippet, "", False))
        ' Repeated GetModule calls with the same number hand out the modules with that number one
        ' after another, in file order.
        Dim A = S.GetModule(7)
        Assert.Equal("Port A", A.Name)
        ' Ext_User_Prm_Data_Const(0) supplies the parameter bytes 0x01 and 0x02.
        Assert.Equal(New Byte() {1, 2}, A.Param)
        Assert.Equal(2, CInt(A.NbOfInputData))
        Dim B = S.GetModule(7)
        Assert.Equal("Port B", B.Name)
        ' With the 0xC0 header, the first length byte 0x41 counts words: (1 + 1) * 2 = 4 outputs.
        ' The second byte 0x00 gives 0 + 1 = 1 input.
        Assert.Equal(4, CInt(B.NbOfOutputData))
        Assert.Equal(1, CInt(B.NbOfInputData))
        ' A third call finds no module left and gives an entry with no name.
        Assert.Null(S.GetModule(7).Name)
        ' An empty path is refused.
        Assert.False(S.Import("", "", False))
        ' a block without its end line, and an in/out module with one length byte, are refused
        Assert.False(S.Import(TestIODD.TempFile("cut.gsd", "Module = ""Port A"" 0x50, 0x01" & vbCrLf & "7" & vbCrLf), "", False))
        Assert.False(S.Import(TestIODD.TempFile("short.gsd", "Module = ""Port C"" 0xC0, 0x41" & vbCrLf & "7" & vbCrLf & "EndModule" & vbCrLf), "", False))
    End Sub
End Class
