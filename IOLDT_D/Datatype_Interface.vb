Imports System.Globalization
Imports IOLDT_DC
Imports IOLDT_DC.clsDeviceType

'---------------------------------------------------------------------------------------------------------------
' Datentyp-Schnittstelle: Kodierung der IODD-Datentypen (IO-Link, Big Endian) und ihre Darstellung in der Oberfläche
'
' Werte werden als Text gehalten: BooleanT "true"/"false", Ganzzahlen dezimal, Float32T invariant, StringT als Text,
' OctetStringT als Hex-Bytes ("01 A2"), TimeT als "yyyy-MM-dd HH:mm:ss", TimeSpanT in Sekunden.
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class Datatype_Interface

    ''' <summary>
    ''' Result of FromUI. SystemNoDatatypeInterface is returned for a simple type FromUI has no case
    ''' for. InputValueNotValid is returned for input that does not parse, lies outside the type or
    ''' its declared values, or fails to encode.
    ''' </summary>
    Public Enum eUIInputError
        NoErr = 0
        SystemNoDatatypeInterface = 1
        InputValueNotValid = 2
    End Enum

    ''' <summary>
    ''' Result of Decode. LengthError is returned for a missing stream or one too short for a
    ''' fixed-width value, and ValueError for a simple type Decode has no case for.
    ''' </summary>
    Public Enum eDataReadError
        NoErr = 0
        LengthError = 1
        ValueError = 2
    End Enum

    ''' <summary>Bits that the value takes in the octet stream.</summary>
    Public MustOverride ReadOnly Property BitLength() As Integer
    ''' <summary>Reads the value from Stream, bitOffset counted from the last bit of the stream.</summary>
    Public MustOverride Function Decode(ByVal Stream() As Byte, ByVal BitOffset As Integer, ByRef Value As String) As eDataReadError
    ''' <summary>Writes the value into Stream, bitOffset counted from the last bit of the stream.</summary>
    Public MustOverride Function Encode(ByVal Value As String, ByVal Stream() As Byte, ByVal BitOffset As Integer) As Boolean
    Public MustOverride Function ToUI(ByVal Value As String, ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As String
    Public MustOverride Function FromUI(ByVal Input As String, ByRef Value As String, ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As eUIInputError

    ''' <summary>
    ''' Returns Nothing for a missing type or one of kind none, so callers must check for Nothing
    ''' before using the result. Every other kind gets a clsIOLDatatype, whose methods fail softly
    ''' on kinds they do not handle.
    ''' </summary>
    Public Shared Function Create(ByVal Simple As clsSimpleDatatype) As Datatype_Interface
        If IsNothing(Simple) OrElse Simple.SimpleDataTypeT = eSimpleDataTypeT.none Then Return Nothing
        Return New clsIOLDatatype(Simple)
    End Function
End Class

''' <summary>
''' The IO-Link simple data types of an IODD.
''' </summary>
Public Class clsIOLDatatype
    Inherits Datatype_Interface

    ''' <summary>
    ''' The IODD simple type. Its kind, fixedLength, encoding, SingleValue and ValueRange drive
    ''' every conversion below.
    ''' </summary>
    Private ReadOnly T As clsSimpleDatatype
    Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    ''' <summary>
    ''' TimeT holds seconds since this instant in its upper 32 bits and a binary fraction of a
    ''' second in its lower 32 bits.
    ''' </summary>
    Private Shared ReadOnly Epoch As New DateTime(1900, 1, 1, 0, 0, 0, DateTimeKind.Utc)

    Public Sub New(ByVal T As clsSimpleDatatype)
        Me.T = T
    End Sub

    Public Overrides ReadOnly Property BitLength() As Integer
        Get
            Return clsDeviceType.BitLengthOf(T)
        End Get
    End Property

#Region "Bits"
    ' Bit i of the stream, counted from the last bit (bit 0 = lowest bit of the last octet).
    Private Shared Function GetBit(ByVal s() As Byte, ByVal i As Integer) As Boolean
        ' o is the octet index from the front. For example, in a 2-octet stream, i = 9 gives o = 2
        ' - 1 - 1 = 0, and bit 1 of s(0) is read. A bit beyond the front of the stream gives o < 0
        ' and reads as 0 instead of throwing.
        Dim o As Integer = s.Length - 1 - i \ 8
        Return o >= 0 AndAlso (s(o) >> (i Mod 8) And 1) = 1
    End Function

    Private Shared Sub SetBit(ByVal s() As Byte, ByVal i As Integer, ByVal v As Boolean)
        ' Unlike GetBit, this has no bounds guard, so i must lie inside the stream.
        Dim o As Integer = s.Length - 1 - i \ 8
        If v Then s(o) = CByte(s(o) Or (1 << (i Mod 8))) Else s(o) = CByte(s(o) And Not (1 << (i Mod 8)))
    End Sub

    ''' <summary>
    ''' Collects bits from the highest down, so bit Offset becomes the least significant bit. For
    ''' example, s = {&amp;H12, &amp;H34}, Offset 4, Bits 8 takes bits 4 to 11 of &amp;H1234, which
    ''' is &amp;H23 = 35.
    ''' </summary>
    Private Shared Function GetUnsigned(ByVal s() As Byte, ByVal Offset As Integer, ByVal Bits As Integer) As ULong
        Dim v As ULong = 0
        For i As Integer = Bits - 1 To 0 Step -1
            v = (v << 1) Or If(GetBit(s, Offset + i), 1UL, 0UL)
        Next
        Return v
    End Function

    ''' <summary>
    ''' Writes only Bits bits starting at Offset. Higher bits of v are dropped and neighbouring bits
    ''' are left as they are, which lets record items share an octet.
    ''' </summary>
    Private Shared Sub SetUnsigned(ByVal s() As Byte, ByVal Offset As Integer, ByVal Bits As Integer, ByVal v As ULong)
        For i As Integer = 0 To Bits - 1
            SetBit(s, Offset + i, ((v >> i) And 1UL) = 1UL)
        Next
    End Sub

    ' Octets of an octet-aligned value; a shorter stream (a string read back shorter) gives what is there.
    Private Shared Function GetOctets(ByVal s() As Byte, ByVal Offset As Integer, ByVal n As Integer) As Byte()
        ' last is the octet holding bit Offset, counted from the end. For example, a 5-octet
        ' stream with Offset 8 and n = 3 gives last = 3 and first = 1, that is, octets 1 to 3;
        ' first is clipped at 0 when the stream is shorter.
        Dim last As Integer = s.Length - 1 - Offset \ 8
        Dim first As Integer = Math.Max(0, last - n + 1)
        If last < 0 Then Return {}
        Return s.Skip(first).Take(last - first + 1).ToArray
    End Function
#End Region

#Region "Kodierung"
    Public Overrides Function Decode(ByVal Stream() As Byte, ByVal BitOffset As Integer, ByRef Value As String) As eDataReadError
        If IsNothing(Stream) Then Return eDataReadError.LengthError
        ' Strings and octet strings skip the length check because GetOctets accepts short streams.
        ' Every other kind needs all BitOffset + BitLength bits to be present.
        Dim Octets As Boolean = T.SimpleDataTypeT = eSimpleDataTypeT.StringT Or T.SimpleDataTypeT = eSimpleDataTypeT.OctetStringT
        If Not Octets And Stream.Length * 8 < BitOffset + BitLength Then Return eDataReadError.LengthError
        Select Case T.SimpleDataTypeT
            Case eSimpleDataTypeT.BooleanT
                ' A boolean of its own takes an octet: 0x00 false, anything else true.
                If Stream.Length = 1 And BitOffset = 0 Then Value = If(Stream(0) <> 0, "true", "false") Else Value = If(GetBit(Stream, BitOffset), "true", "false")
            Case eSimpleDataTypeT.UIntegerT
                Value = GetUnsigned(Stream, BitOffset, BitLength).ToString(Inv)
            Case eSimpleDataTypeT.IntegerT
                Dim u As ULong = GetUnsigned(Stream, BitOffset, BitLength)
                ' Clearing bit 63 before CLng keeps the conversion from overflowing when a 64-bit
                ' value has its top bit set.
                Dim v As Long = CLng(u And &H7FFFFFFFFFFFFFFFUL)
                ' Sign extension. For example, an 8-bit value with u = 254 has its top bit set, so
                ' v = 254 - 256 = -2.
                If BitLength < 64 AndAlso ((u >> (BitLength - 1)) And 1UL) = 1UL Then v -= 1L << BitLength
                ' 1L << 64 cannot be used, so Long.MaxValue + 1 is subtracted in two steps. For
                ' example, u with all bits set gives v = MaxValue - MaxValue - 1 = -1.
                If BitLength = 64 AndAlso (u >> 63) = 1UL Then v = v - Long.MaxValue - 1
                Value = v.ToString(Inv)
            Case eSimpleDataTypeT.Float32T
                ' The 32 bits are reinterpreted as an IEEE single. GetBytes and ToSingle both use
                ' the machine's byte order, so the bit pattern survives, and "R" formats the
                ' number so that it parses back to the same value.
                Dim b() As Byte = BitConverter.GetBytes(CUInt(GetUnsigned(Stream, BitOffset, 32)))
                Value = BitConverter.ToSingle(b, 0).ToString("R", Inv)
            Case eSimpleDataTypeT.TimeT
                Dim u As ULong = GetUnsigned(Stream, BitOffset, 64)
                ' For example, u = &H180000000 is 1 second and half a second after the epoch. The
                ' output format drops the fraction and shows "1900-01-01 00:00:01".
                Value = Epoch.AddSeconds(u >> 32).AddTicks(CLng((u And &HFFFFFFFFUL) * TimeSpan.TicksPerSecond / 4294967296.0)).ToString("yyyy-MM-dd HH:mm:ss", Inv)
            Case eSimpleDataTypeT.TimeSpanT
                Dim u As ULong = GetUnsigned(Stream, BitOffset, 64)
                ' A signed 64-bit count of seconds with 32 fraction bits, read the same way as a
                ' 64-bit IntegerT. For example, u = &H180000000 gives 1.5 and the text "1.5"; at
                ' most three decimals are shown.
                Dim v As Long = If((u >> 63) = 1UL, CLng(u And &H7FFFFFFFFFFFFFFFUL) - Long.MaxValue - 1, CLng(u))
                Value = (v / 4294967296.0).ToString("0.###", Inv)
            Case eSimpleDataTypeT.StringT
                Dim b() As Byte = GetOctets(Stream, BitOffset, T.fixedLength)
                ' The string ends at the first zero octet, so the zero padding that Encode writes
                ' does not show up in the text.
                Dim n As Integer = Array.IndexOf(b, CByte(0))
                If n >= 0 Then b = b.Take(n).ToArray
                Value = If(T.encoding = clsIODD.eEncoding.USASCII, Text.Encoding.ASCII, Text.Encoding.UTF8).GetString(b)
            Case eSimpleDataTypeT.OctetStringT
                Value = IOLDT_C.modCommon.DisplayByteString(GetOctets(Stream, BitOffset, T.fixedLength), IOLDT_C.modCommon.eFormat.hex).Trim
            Case Else
                Return eDataReadError.ValueError
        End Select
        Return eDataReadError.NoErr
    End Function

    Public Overrides Function Encode(ByVal Value As String, ByVal Stream() As Byte, ByVal BitOffset As Integer) As Boolean
        ' Fails with False instead of throwing. This covers a missing value, parse errors caught
        ' below, a string longer than fixedLength, and kinds without a case.
        If IsNothing(Value) Then Return False
        Try
            Select Case T.SimpleDataTypeT
                Case eSimpleDataTypeT.BooleanT
                    ' Anything other than "true" (in any case) or "1" encodes false.
                    Dim v As Boolean = (LCase(Value) = "true" Or Value = "1")
                    ' A lone boolean octet is written as &HFF for true. Decode reads any nonzero
                    ' octet back as true.
                    If Stream.Length = 1 And BitOffset = 0 Then Stream(0) = If(v, CByte(&HFF), CByte(0)) Else SetBit(Stream, BitOffset, v)
                Case eSimpleDataTypeT.UIntegerT
                    SetUnsigned(Stream, BitOffset, BitLength, ULong.Parse(Value, Inv))
                Case eSimpleDataTypeT.IntegerT
                    ' Masking to BitLength keeps the two's-complement bits; for example, -2 in 8
                    ' bits gives -2 And 255 = 254. Range checking is left to FromUI.
                    SetUnsigned(Stream, BitOffset, BitLength, CULng(Long.Parse(Value, Inv) And If(BitLength = 64, -1L, (1L << BitLength) - 1)))
                Case eSimpleDataTypeT.Float32T
                    SetUnsigned(Stream, BitOffset, 32, BitConverter.ToUInt32(BitConverter.GetBytes(Single.Parse(Value, Inv)), 0))
                Case eSimpleDataTypeT.TimeT
                    Dim d As TimeSpan = DateTime.SpecifyKind(DateTime.ParseExact(Value, "yyyy-MM-dd HH:mm:ss", Inv), DateTimeKind.Utc) - Epoch
                    ' Only whole seconds are written, and the fraction half stays zero. A date
                    ' before the epoch gives negative seconds, and CULng then throws, which the
                    ' Catch turns into False.
                    SetUnsigned(Stream, BitOffset, 64, CULng(Math.Floor(d.TotalSeconds)) << 32)
                Case eSimpleDataTypeT.TimeSpanT
                    ' The seconds are scaled by 2^32 and rounded. For example, 1.5 becomes
                    ' &H180000000.
                    SetUnsigned(Stream, BitOffset, 64, CULng(CLng(Math.Round(Double.Parse(Value, Inv) * 4294967296.0)) And -1L))
                Case eSimpleDataTypeT.StringT, eSimpleDataTypeT.OctetStringT
                    Dim b() As Byte
                    If T.SimpleDataTypeT = eSimpleDataTypeT.StringT Then
                        b = If(T.encoding = clsIODD.eEncoding.USASCII, Text.Encoding.ASCII, Text.Encoding.UTF8).GetBytes(Value)
                    Else
                        ' A blank octet string gives zero octets, which the loop below writes as
                        ' all-zero padding.
                        b = If(Trim(Value) = "", New Byte() {}, IOLDT_C.modCommon.GetByteStringInput(Value, IOLDT_C.modCommon.eFormat.hex))
                    End If
                    If b.Length > T.fixedLength Then Return False
                    ' first is the front index of the fixedLength field; the value fills it from
                    ' its start and the rest is zero-filled. For example, a 10-octet stream with
                    ' BitOffset 16 and fixedLength 4 gives first = 10 - 2 - 4 = 4, that is, octets
                    ' 4 to 7.
                    Dim first As Integer = Stream.Length - BitOffset \ 8 - T.fixedLength
                    For i As Integer = 0 To T.fixedLength - 1
                        Stream(first + i) = If(i < b.Length, b(i), CByte(0))
                    Next
                Case Else
                    Return False
            End Select
        Catch
            ' Parse errors, overflowing conversions and indices outside Stream all end here as
            ' False.
            Return False
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The encoded value alone: a record item's bits right-aligned in the octets they need.
    ''' </summary>
    Public Function GetBytes(ByVal Value As String) As Byte()
        ' A boolean gets one octet so that Encode takes its lone-octet path. Other kinds get
        ' (BitLength + 7) \ 8 octets; for example, 12 bits gives 2 octets with the value in the
        ' low 12 bits.
        Dim b(If(T.SimpleDataTypeT = eSimpleDataTypeT.BooleanT, 0, (BitLength + 7) \ 8 - 1)) As Byte
        If Not Encode(Value, b, 0) Then Return Nothing
        Return b
    End Function
#End Region

#Region "Oberfläche"
    Private ReadOnly Property Numeric() As Boolean
        Get
            Return T.SimpleDataTypeT = eSimpleDataTypeT.UIntegerT Or T.SimpleDataTypeT = eSimpleDataTypeT.IntegerT Or T.SimpleDataTypeT = eSimpleDataTypeT.Float32T
        End Get
    End Property

    ''' <summary>
    ''' Def is returned when s is missing or does not read as an invariant number after GetVal.
    ''' FromUI passes NaN as Def so that text which is not a number never compares equal.
    ''' </summary>
    Private Shared Function Num(ByVal s As String, ByVal Def As Double) As Double
        Dim d As Double
        If Double.TryParse(IOLDT_C.modCommon.GetVal(If(s, "")), NumberStyles.Float, Inv, d) Then Return d
        Return Def
    End Function

    ''' <summary>
    ''' Shows the value: an enumerated value by its name, a number scaled by gradient and offset in
    ''' the display format (Dec, Dec.n with n decimals, Hex, Bin).
    ''' </summary>
    Public Overrides Function ToUI(ByVal Value As String, ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As String
        If IsNothing(Value) Then Return ""
        ' Single values are matched first. For a boolean, a single value "1" also matches "true",
        ' and any other single value also matches "false".
        If Not IsNothing(T.SingleValue) Then
            For Each sv In T.SingleValue
                If sv.Value = Value Or (T.SimpleDataTypeT = eSimpleDataTypeT.BooleanT AndAlso (sv.Value = "1") = (Value = "true")) Then Return sv.Name
            Next
        End If
        ' Strings, times and booleans without a matching single value are returned in their stored
        ' text form.
        If Not Numeric Then Return Value
        Dim Fmt As String = If(DisplayFormat, "")
        If LCase(Fmt) = "hex" Or LCase(Fmt) = "bin" Then
            ' Hex and Bin show the raw bits and ignore gradient and offset. For example, an 8-bit
            ' IntegerT -2 gives 254, shown as "0xFE" or "0b11111110".
            Dim u As ULong = CULng(Long.Parse(Value, Inv) And If(BitLength >= 64, -1L, (1L << BitLength) - 1))
            If LCase(Fmt) = "hex" Then Return "0x" & Hex(u)
            Return "0b" & Convert.ToString(CLng(u), 2)
        End If
        ' For example, 250 with gradient 0.1, offset -10 and format "Dec.1" gives 15, shown as
        ' "15.0". The "Dec." prefix is matched case-sensitively, and the digits after it set the
        ' decimals.
        Dim v As Double = Double.Parse(Value, Inv) * Num(Gradient, 1) + Num(Offset, 0)
        If Fmt.StartsWith("Dec.") Then Return v.ToString("F" & Val(Mid(Fmt, 5)), Inv)
        Return v.ToString(Inv)
    End Function

    ''' <summary>
    ''' Takes an input: an enumeration name, or a number (dec, 0x hex, 0b bin) that is scaled back by
    ''' gradient and offset and must lie in a value range or match a single value of the type, or at
    ''' least fit the type.
    ''' </summary>
    Public Overrides Function FromUI(ByVal Input As String, ByRef Value As String, ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As eUIInputError
        Input = Trim(If(Input, ""))
        If Not IsNothing(T.SingleValue) Then
            For Each sv In T.SingleValue
                ' Enumeration names are tried first. For a boolean, a single value of "1" or
                ' "true" stores "true" and any other stores "false".
                If sv.Name = Input Then Value = If(T.SimpleDataTypeT = eSimpleDataTypeT.BooleanT, If(sv.Value = "1" Or LCase(sv.Value) = "true", "true", "false"), sv.Value) : Return eUIInputError.NoErr
            Next
        End If
        Dim Candidate As String
        Select Case T.SimpleDataTypeT
            Case eSimpleDataTypeT.BooleanT
                Select Case LCase(Input)
                    Case "true", "1" : Candidate = "true"
                    Case "false", "0" : Candidate = "false"
                    Case Else : Return eUIInputError.InputValueNotValid
                End Select
            Case eSimpleDataTypeT.UIntegerT, eSimpleDataTypeT.IntegerT, eSimpleDataTypeT.Float32T
                Dim d As Double
                If Not Double.TryParse(IOLDT_C.modCommon.GetVal(Input), NumberStyles.Float, Inv, d) Then Return eUIInputError.InputValueNotValid
                ' Hex and binary input is taken as the raw value, while decimal input is unscaled.
                ' For example, 15 with gradient 0.1 and offset -10 gives (15 + 10) / 0.1, which is
                ' about 250.
                If Not (LCase(Left(Input, 2)) = "0x" Or LCase(Left(Input, 2)) = "0b") Then d = (d - Num(Offset, 0)) / Num(Gradient, 1)
                If T.SimpleDataTypeT = eSimpleDataTypeT.Float32T Then
                    Candidate = CSng(d).ToString("R", Inv)
                Else
                    ' The 1e-6 tolerance absorbs the small error of the unscaling division before
                    ' the value is rounded to a whole number.
                    If Math.Abs(d - Math.Round(d)) > 0.000001 Then Return eUIInputError.InputValueNotValid
                    ' The limits come from BitLength; for example, 8 bits gives -128 to 127 for
                    ' IntegerT and 0 to 255 for UIntegerT.
                    Dim Min As Double = If(T.SimpleDataTypeT = eSimpleDataTypeT.UIntegerT, 0, -(2.0 ^ (BitLength - 1)))
                    Dim Max As Double = If(T.SimpleDataTypeT = eSimpleDataTypeT.UIntegerT, 2.0 ^ BitLength - 1, 2.0 ^ (BitLength - 1) - 1)
                    d = Math.Round(d)
                    If d < Min Or d > Max Then Return eUIInputError.InputValueNotValid
                    Candidate = d.ToString("0", Inv)
                End If
                ' When the type declares single values or ranges, the number must equal a numeric
                ' single value or lie in some range. With single values alone, any other number is
                ' rejected, and a missing range bound counts as unbounded.
                If Not IsNothing(T.ValueRange) Or Not IsNothing(T.SingleValue) Then
                    Dim OK As Boolean = Not IsNothing(T.SingleValue) AndAlso T.SingleValue.Any(Function(sv) Num(sv.Value, Double.NaN) = Double.Parse(Candidate, Inv))
                    If Not IsNothing(T.ValueRange) Then
                        OK = OK Or T.ValueRange.Any(Function(r) Num(r.lowerValue, Double.MinValue) <= Double.Parse(Candidate, Inv) And Double.Parse(Candidate, Inv) <= Num(r.upperValue, Double.MaxValue))
                    End If
                    If Not OK Then Return eUIInputError.InputValueNotValid
                End If
            Case eSimpleDataTypeT.TimeT
                Dim dt As DateTime
                If Not DateTime.TryParseExact(Input, "yyyy-MM-dd HH:mm:ss", Inv, DateTimeStyles.None, dt) Then Return eUIInputError.InputValueNotValid
                Candidate = Input
            Case eSimpleDataTypeT.TimeSpanT
                Dim d As Double
                ' Any invariant number of seconds is accepted as is; gradient and offset do not
                ' apply to time spans.
                If Not Double.TryParse(Input, NumberStyles.Float, Inv, d) Then Return eUIInputError.InputValueNotValid
                Candidate = Input
            Case eSimpleDataTypeT.StringT, eSimpleDataTypeT.OctetStringT
                Candidate = Input
            Case Else
                Return eUIInputError.SystemNoDatatypeInterface
        End Select
        ' Encoding the candidate is the last check. It rejects, for example, strings longer than
        ' fixedLength, octet-string text that does not convert, and times before the epoch.
        If IsNothing(GetBytes(Candidate)) Then Return eUIInputError.InputValueNotValid
        Value = Candidate
        Return eUIInputError.NoErr
    End Function
#End Region
End Class
