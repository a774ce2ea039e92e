Imports IOLDT_C
Imports IOLDT_C.modCommon
Imports Xunit

''' <summary>
''' Tests for the text translation in clsText and the shared helpers of modCommon and clsXML.
''' </summary>
Public Class TestCommon
    <Fact>
    Public Sub TextsTranslateWhenPresent()
        ' no texts file beside the program: the defaults
        Assert.Equal("Import IODD", msg("ImportIODD", "Import IODD"))
        ' Three entries: one with English and German, one with English only, and one marked
        ' excluded.
        Dim File As String = TestIODD.TempFile(c_FileName_Text,
            "<?xml version=""1.0"" encoding=""utf-8""?><IOLINK_Device_Tool_Texts><Texts>" &
            "<Text textId=""frmTest.text"" default=""Test"" en=""Test EN"" de=""Test DE""/>" &
            "<Text textId=""frmTest.btnOk.text"" default=""OK"" en=""Ok""/>" &
            "<Text textId=""Hidden"" default=""H"" en=""Hidden"" excluded=""True""/>" &
            "</Texts></IOLINK_Device_Tool_Texts>")
        Dim T As New clsText(File)
        T.Language = clsText.e_Language.de
        ' An excluded entry yields an empty string even though a default is passed.
        Assert.Equal("", T.Getmsg("Hidden", "H"))
        ' An id missing from the file gives back the default passed in.
        Assert.Equal("New", T.Getmsg("NewId", "New"))
        ' a language without a slot in the texts file takes English
        T.Language = clsText.e_Language.pt
        Assert.Equal("Test EN", T.Getmsg("frmTest.text", "Test"))
        T.Language = clsText.e_Language.de
        Using F As New Form With {.Name = "frmTest", .Text = "Test"}
            Dim B As New Button With {.Name = "btnOk", .Text = "OK"}
            Dim Box As New TextBox With {.Name = "tbValue", .Text = "12"}
            F.Controls.Add(B)
            F.Controls.Add(Box)
            ' Controls are matched by ids built from form and control names: the caption takes the
            ' German text, the button has no German text and falls back to English, and the text
            ' box has no entry, so it keeps "12".
            T.SetLanguage(F)
            Assert.Equal("Test DE", F.Text)
            Assert.Equal("Ok", B.Text)
            Assert.Equal("12", Box.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Helpers()
        Dim X As New clsXML
        Dim xml As String = "<a><b v=""1""/><b v=""2""><c>t</c></b></a>"
        ' Paths are element names joined by backslashes; two b elements lie under a.
        Assert.Equal(2, X.XmlGetNumberOfElements(xml, "a\b"))
        ' "(1)" picks the second b, counting from zero; the last argument names the attribute
        ' read.
        Assert.Equal("2", X.XmlGetValue(xml, "a\b(1)", "v"))
        ' An empty attribute name reads the element's text instead.
        Assert.Equal("t", X.XmlGetValue(xml, "a\b(1)\c", ""))
        ' a node without the attribute asked for is passed over
        Dim Doc As String = "<IODevice xmlns=""http://www.io-link.com/IODD/2010/10""><b/><b w=""1"" f=""x""/></IODevice>"
        ' The iodd prefix is bound to the IODD namespace; the first b has no w and is passed over,
        ' the second matches w="1" and gives its f.
        Assert.Equal("x", X.GetAttributeValue(Doc, "/iodd:IODevice/iodd:b", "w", "1", "f"))
        Assert.Equal("", X.GetAttributeValue(Doc, "/iodd:IODevice/iodd:b", "w", "1", "g"))
        ' A comma decimal comes back with a point; 0x and 0b input is returned as decimal: 0x1F is
        ' 31 and 0b101 is 5.
        Assert.Equal("1.5", GetVal("1,5"))
        Assert.Equal("31", GetVal("0x1F"))
        Assert.Equal("5", GetVal("0b101"))
        Assert.Equal("0A", HEX2(10))
        Assert.Equal("00FF", HEX4(255))
        ' Each helper pads to its digit count: 4096 is 0x1000, shown as 00001000.
        Assert.Equal("00001000", HEX8(4096))
        ' Hex and decimal output put a space after every byte; the extra argument 1 stops after
        ' the first byte, and char gives the characters with no separator.
        Assert.Equal("41 42 ", DisplayByteString({65, 66}, eFormat.hex))
        Assert.Equal("65 ", DisplayByteString({65, 66}, eFormat.dec, 1))
        Assert.Equal("AB", DisplayByteString({65, 66}, eFormat.char))
        Assert.Equal(New Byte() {65, 255}, GetByteStringInput(" 41 FF ", eFormat.hex))
        ' Surrounding spaces are ignored; a token that is not a number becomes 0, so "7 x" gives 7
        ' and 0.
        Assert.Equal(New Byte() {7, 0}, GetByteStringInput("7 x", eFormat.dec))
        ' File and folder split at the last separator, backslash or slash alike.
        Assert.Equal("b.xml", GetFile("C:\a\b.xml"))
        Assert.Equal("C:\a", GetPath("C:\a\b.xml"))
        ' paths as Mono's file dialogs give them
        Assert.Equal("b.xml", GetFile("/tmp/a/b.xml"))
        Assert.Equal("/tmp/a", GetPath("/tmp/a/b.xml"))
        ' The name gets the ID_ prefix, and the space and hyphen become underscores.
        Assert.Equal("ID_Simtek_Automation_1", StrToName("Simtek Automation-1"))
    End Sub
End Class
