Imports IOLDT_DC
Imports IOLDT_DC.clsDeviceType

'---------------------------------------------------------------------------------------------------------------
' Instanz eines Parameters oder einer Prozessdaten-Struktur: der Wert jedes Elements (Subindex 0 = einfacher Wert,
' sonst Record- bzw. Array-Element) mit Zustand und Fehlercode
'---------------------------------------------------------------------------------------------------------------
Public Class clsInstance
    ''' <summary>The variable (for process data: its layout, with index 0).</summary>
    Public varType As clsVariable
    Public Value As clsInstanceValue

    Public Sub New(ByVal Variable As clsVariable)
        varType = Variable
        Value = New clsInstanceValue(Variable.Datatype)
        If Variable.defaultValue <> "" AndAlso Not IsNothing(Value.InstanceItemValue(0)) Then
            Value.InstanceItemValue(0).Value = Variable.defaultValue
            Value.InstanceItemValue(0).State = e_VariableState.initial
        End If
    End Sub
End Class

Public Class clsInstanceValue
    Public ReadOnly Datatype As clsDatatype
    Private ReadOnly Items As New Dictionary(Of Integer, clsInstanceItemValue)

    Public Sub New(ByVal Datatype As clsDatatype)
        Me.Datatype = Datatype
        If Datatype.ComplexDataTypeT = eComplexDataType.SimpleDatatype Then
            Items(0) = New clsInstanceItemValue(Datatype.SimpleDataType, 0)
        Else
            For Each ri In Datatype.RecordItem
                Items(ri.subindex) = New clsInstanceItemValue(ri.SimpleDatatype, ri.bitOffset)
            Next
        End If
    End Sub

    ''' <summary>
    ''' The element of subindex (0 for a simple value); Nothing when there is none.
    ''' </summary>
    Public Function InstanceItemValue(ByVal subindex As Integer) As clsInstanceItemValue
        If Items.ContainsKey(subindex) Then Return Items(subindex)
        Return Nothing
    End Function

    Public ReadOnly Property Changed() As Boolean
        Get
            Return Items.Values.Any(Function(i) i.State = e_VariableState.changed)
        End Get
    End Property

    Private ReadOnly Property Octets() As Integer
        Get
            Return (Datatype.bitLength + 7) \ 8
        End Get
    End Property

    ''' <summary>
    ''' Takes the whole value as read from the device; every element becomes synchronized.
    ''' </summary>
    Public Function PutInstanceBytes(ByVal Data() As Byte) As Datatype_Interface.eDataReadError
        If IsNothing(Data) Then Return Datatype_Interface.eDataReadError.LengthError
        If Datatype.ComplexDataTypeT <> eComplexDataType.SimpleDatatype And Data.Length < Octets Then Return Datatype_Interface.eDataReadError.LengthError
        For Each Item In Items.Values
            Dim r As Datatype_Interface.eDataReadError = Item.PutBytesAt(Data)
            If r <> Datatype_Interface.eDataReadError.NoErr Then Return r
        Next
        Return Datatype_Interface.eDataReadError.NoErr
    End Function

    ''' <summary>
    ''' The whole value as the device takes it; elements without a value stay 0.
    ''' </summary>
    Public Function GetInstanceBytes() As Byte()
        If Datatype.ComplexDataTypeT = eComplexDataType.SimpleDatatype Then Return Items(0).GetBytes()
        Dim b(Octets - 1) As Byte
        For Each Item In Items.Values
            If Not IsNothing(Item.Value) AndAlso Not IsNothing(Item.Codec) Then Item.Codec.Encode(Item.Value, b, Item.BitOffset)
        Next
        Return b
    End Function

    Public Sub PutInstanceReadError(ByVal IOL_ErrorCode As Integer)
        For Each Item In Items.Values
            Item.State = e_VariableState.read_error
            Item.Err = IOL_ErrorCode
        Next
    End Sub

    ''' <summary>
    ''' The result of writing the whole value: 0 synchronizes every element, else write_error.
    ''' </summary>
    Public Sub PutState(ByVal IOL_ErrorCode As Integer)
        For Each Item In Items.Values
            Item.PutState(IOL_ErrorCode)
        Next
    End Sub
End Class

Public Class clsInstanceItemValue
    Public Value As String = Nothing
    Public State As e_VariableState = e_VariableState.empty
    Public Err As Integer = 0
    Public ReadOnly Codec As clsIOLDatatype
    Public ReadOnly BitOffset As Integer

    Public Sub New(ByVal Datatype As clsSimpleDatatype, ByVal BitOffset As Integer)
        Codec = CType(Datatype_Interface.Create(Datatype), clsIOLDatatype)
        Me.BitOffset = BitOffset
    End Sub

    Public Function GetValueUI(ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As String
        If IsNothing(Codec) Or IsNothing(Value) Then Return If(Value, "")
        Return Codec.ToUI(Value, DisplayFormat, Gradient, Offset)
    End Function

    ''' <summary>
    ''' Takes an input from the user: checked against the data type; an accepted value is "changed".
    ''' </summary>
    Public Function PutValueUI(ByVal Input As String, ByRef rErr As String, ByVal DisplayFormat As String, ByVal Gradient As String, ByVal Offset As String) As Datatype_Interface.eUIInputError
        If IsNothing(Codec) Then Return Datatype_Interface.eUIInputError.SystemNoDatatypeInterface
        Dim NewValue As String = Nothing
        Dim r As Datatype_Interface.eUIInputError = Codec.FromUI(Input, NewValue, DisplayFormat, Gradient, Offset)
        If r = Datatype_Interface.eUIInputError.NoErr Then
            If NewValue <> Value Or State <> e_VariableState.synchronized_with_device Then State = e_VariableState.changed
            Value = NewValue
        Else
            rErr = r.ToString
        End If
        Return r
    End Function

    ''' <summary>The element's own encoded value (for a write by subindex).</summary>
    Public Function GetBytes() As Byte()
        If IsNothing(Codec) Then Return Nothing
        Return Codec.GetBytes(Value)
    End Function

    ''' <summary>The element's own value as read by subindex.</summary>
    Public Function PutBytes(ByVal Data() As Byte) As Datatype_Interface.eDataReadError
        If IsNothing(Codec) Then Return Datatype_Interface.eDataReadError.ValueError
        Dim v As String = Nothing
        Dim r As Datatype_Interface.eDataReadError = Codec.Decode(Data, 0, v)
        If r = Datatype_Interface.eDataReadError.NoErr Then Value = v : State = e_VariableState.synchronized_with_device : Err = 0
        Return r
    End Function

    Friend Function PutBytesAt(ByVal Data() As Byte) As Datatype_Interface.eDataReadError
        If IsNothing(Codec) Then Return Datatype_Interface.eDataReadError.ValueError
        Dim v As String = Nothing
        Dim r As Datatype_Interface.eDataReadError = Codec.Decode(Data, BitOffset, v)
        If r = Datatype_Interface.eDataReadError.NoErr Then Value = v : State = e_VariableState.synchronized_with_device : Err = 0
        Return r
    End Function

    ''' <summary>The result of a write: 0 synchronizes, any other IO-Link error code is a write error.</summary>
    Public Sub PutState(ByVal IOL_ErrorCode As Integer)
        Err = IOL_ErrorCode
        State = If(IOL_ErrorCode = 0, e_VariableState.synchronized_with_device, e_VariableState.write_error)
    End Sub
End Class
