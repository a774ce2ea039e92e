Imports IOLDT_C
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_DC.clsDeviceType
Imports Xunit

''' <summary>
''' Tests for encoding IO-Link data types and for checking and showing user input.
''' </summary>
Public Class TestDevice
    ''' <summary>
    ''' Bits sets the bit length and Octets the fixed length; strings are coded as UTF-8.
    ''' </summary>
    Private Shared Function Simple(ByVal T As eSimpleDataTypeT, Optional ByVal Bits As Integer = 0, Optional ByVal Octets As Integer = 0) As clsIOLDatatype
        Return New clsIOLDatatype(New clsSimpleDatatype With {.SimpleDataTypeT = T, .bitLength = Bits, .fixedLength = Octets, .encoding = clsIODD.eEncoding.UTF8})
    End Function

    ''' <summary>
    ''' Encodes, decodes the bytes again and checks that the same text comes back; the bytes are
    ''' returned for the caller's check.
    ''' </summary>
    Private Shared Function RoundTrip(ByVal C As clsIOLDatatype, ByVal Value As String) As Byte()
        Dim b() As Byte = C.GetBytes(Value)
        Dim Back As String = Nothing
        Assert.Equal(Datatype_Interface.eDataReadError.NoErr, C.Decode(b, 0, Back))
        Assert.Equal(Value, Back)
        Return b
    End Function

    <Fact>
    Public Sub EncodingOfTheDataTypes()
        ' Most significant byte first: 100 is 0x0064.
        Assert.Equal(New Byte() {&H0, &H64}, RoundTrip(Simple(eSimpleDataTypeT.UIntegerT, 16), "100"))
        ' Two's complement: -2 in 16 bits is 0xFFFE.
        Assert.Equal(New Byte() {&HFF, &HFE}, RoundTrip(Simple(eSimpleDataTypeT.IntegerT, 16), "-2"))
        ' -1 in 7 bits is seven one bits, 0x7F; bit 7 stays clear.
        Assert.Equal(New Byte() {&H7F}, RoundTrip(Simple(eSimpleDataTypeT.IntegerT, 7), "-1"))
        Assert.Equal(New Byte() {&HFF}, RoundTrip(Simple(eSimpleDataTypeT.BooleanT), "true"))
        ' 1.5 as an IEEE 754 single is 0x3FC00000, sent high byte first.
        Assert.Equal(New Byte() {&H3F, &HC0, 0, 0}, RoundTrip(Simple(eSimpleDataTypeT.Float32T), "1.5"))
        ' A string shorter than its fixed length of four octets is padded with zeros, and decoding
        ' drops them again.
        Assert.Equal(New Byte() {&H41, &H42, 0, 0}, RoundTrip(Simple(eSimpleDataTypeT.StringT, 0, 4), "AB"))
        Assert.Equal(New Byte() {&H1, &HA2}, RoundTrip(Simple(eSimpleDataTypeT.OctetStringT, 0, 2), "01 A2"))
        ' 0x83AA7E80 is 2208988800, the seconds from 1900-01-01 to 1970-01-01; the four bytes of
        ' fraction stay zero.
        Assert.Equal(New Byte() {&H83, &HAA, &H7E, &H80, 0, 0, 0, 0}, RoundTrip(Simple(eSimpleDataTypeT.TimeT), "1970-01-01 00:00:00"))
        ' Whole seconds fill the first four bytes and the fraction the last four: 0x80000000 is
        ' one half.
        Assert.Equal(New Byte() {0, 0, 0, 1, &H80, 0, 0, 0}, RoundTrip(Simple(eSimpleDataTypeT.TimeSpanT), "1.5"))
        ' a string read back shorter than its fixed length, and a value that does not fit
        Dim v As String = Nothing
        ' Two bytes are accepted for a string whose fixed length is eight.
        Simple(eSimpleDataTypeT.StringT, 0, 8).Decode({&H4F, &H4B}, 0, v)
        Assert.Equal("OK", v)
        ' Text longer than the fixed length gives Nothing instead of bytes.
        Assert.Null(Simple(eSimpleDataTypeT.StringT, 0, 1).GetBytes("too long"))
        ' One byte is too short for a 16-bit value.
        Assert.Equal(Datatype_Interface.eDataReadError.LengthError, Simple(eSimpleDataTypeT.UIntegerT, 16).Decode({1}, 0, v))
    End Sub

    <Fact>
    Public Sub InputIsCheckedAndShownInTheDisplayFormat()
        ' Allowed values: the range 0 to 1000 plus the named single value 65535.
        Dim T As New clsSimpleDatatype With {.SimpleDataTypeT = eSimpleDataTypeT.UIntegerT, .bitLength = 16,
            .ValueRange = {New clsValueRange With {.lowerValue = "0", .upperValue = "1000"}},
            .SingleValue = {New clsSingleValue With {.Value = "65535", .Name = "off"}}}
        Dim C As New clsIOLDatatype(T)
        Dim v As String = Nothing
        ' The arguments after v are format, gradient and offset: the raw value is (95 - (-5)) /
        ' 0.1 = 1000, and ToUI reverses it as 1000 × 0.1 - 5 = 95.
        Assert.Equal(Datatype_Interface.eUIInputError.NoErr, C.FromUI("95", v, "Dec", "0.1", "-5"))
        Assert.Equal("1000", v)
        Assert.Equal("95", C.ToUI(v, "Dec", "0.1", "-5"))
        ' Hex shows the raw value: 1000 is 0x3E8.
        Assert.Equal("0x3E8", C.ToUI(v, "Hex", "", ""))
        ' "Dec.2" gives two decimals: 1000 × 0.01 = 10.00.
        Assert.Equal("10.00", C.ToUI(v, "Dec.2", "0.01", ""))
        ' (96 + 5) / 0.1 = 1010 lies above the range and is refused.
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, C.FromUI("96", v, "Dec", "0.1", "-5"))
        ' A single value's name is accepted as input and gives its number; ToUI shows the name
        ' again.
        Assert.Equal(Datatype_Interface.eUIInputError.NoErr, C.FromUI("off", v, "", "", ""))
        Assert.Equal("65535", v)
        Assert.Equal("off", C.ToUI(v, "", "", ""))
        ' 0x input is accepted even without a format: 0x10 gives 16.
        Assert.Equal(Datatype_Interface.eUIInputError.NoErr, C.FromUI("0x10", v, "", "", ""))
        Assert.Equal("16", v)
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, C.FromUI("1001", v, "", "", ""))
        ' A fraction or plain text is not a valid unsigned integer.
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, C.FromUI("12.5", v, "", "", ""))
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, C.FromUI("abc", v, "", "", ""))
        Dim Free As clsIOLDatatype = Simple(eSimpleDataTypeT.IntegerT, 8)
        ' With no range given, the bit length sets the bounds: 8 bits allow -128 to 127.
        Assert.Equal(Datatype_Interface.eUIInputError.NoErr, Free.FromUI("-128", v, "", "", ""))
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, Free.FromUI("128", v, "", "", ""))
        Assert.Equal(Datatype_Interface.eUIInputError.InputValueNotValid, Simple(eSimpleDataTypeT.BooleanT).FromUI("maybe", v, "", "", ""))
        ' An item value built over a bare clsSimpleDatatype answers SystemNoDatatypeInterface
        ' instead of converting the input.
        Assert.Equal(Datatype_Interface.eUIInputError.SystemNoDatatypeInterface,
                     New clsInstanceItemValue(New clsSimpleDatatype, 0).PutValueUI("1", "", "", "", ""))
    End Sub

    <Fact>
    Public Sub RecordItemsByBitOffset()
        Dim Source As String = Nothing
        Dim Ctg As clsDeviceCatalog = TestDeviceCatalog.NewCatalog(Source)
        Ctg.ImportDeviceTypes(Source, CatalogUIInterface.eRange.FromDir)
        ' Device type for vendor 1000 and device 4097 from the imported test IODDs, opened in the
        ' Specialist role.
        Dim D As New clsDevice(Ctg.DeviceType(Ctg.GetCatalogKey(1000, 4097), False), Nothing, 0, Nothing, Device_Interface.eUserRole.Specialist, "en", Nothing, Nothing, Nothing)
        Dim PD As clsInstanceValue = D.ProcessDataInputInstance.Value
        ' With the temperature item at bit offset 1 and 14 bits long, 0x0A65 shifted right by one
        ' is 0x0532, which is 1330; the remaining item reads true.
        Assert.Equal(Datatype_Interface.eDataReadError.NoErr, PD.PutInstanceBytes({&HA, &H65}))
        Assert.Equal("1330", PD.InstanceItemValue(1).Value)
        Assert.Equal("true", PD.InstanceItemValue(2).Value)
        PD.InstanceItemValue(1).Value = "-1"
        PD.InstanceItemValue(2).Value = "false"
        ' -1 in 14 bits is 0x3FFF; placed at offset 1 that is 0x7FFE, and false clears the lowest
        ' bit.
        Assert.Equal(New Byte() {&H7F, &HFE}, PD.GetInstanceBytes())
        ' One byte is shorter than the two bytes of process data.
        Assert.Equal(Datatype_Interface.eDataReadError.LengthError, PD.PutInstanceBytes({1}))
        ' the initial value of a parameter is its IODD default
        Assert.Equal("100", D.VariableInstance(64).Value.InstanceItemValue(0).Value)
        ' A value the device has not delivered yet keeps the initial state.
        Assert.Equal(e_VariableState.initial, D.VariableInstance(64).Value.InstanceItemValue(0).State)
    End Sub
End Class
