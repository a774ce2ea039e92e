Imports IOLDT_C
Imports IOLDT_C.modCommon
Imports IOLDT_C.modCommNetProfile

'---------------------------------------------------------------------------------------------------------------
' Gerätetyp: eine vollständig gelesene IODD, mit aufgelösten Texten, Datentypen und Standard-Definitionen
'---------------------------------------------------------------------------------------------------------------
Public Class clsDeviceType

#Region "Typen"
    ''' <summary>
    ''' Aliases share values (Parameter = ISDU = 0, ProcessDataIn = PD_in = 1, ProcessDataOut =
    ''' PD_out = 2), so either name compares equal.
    ''' </summary>
    Public Enum eVarType
        Parameter = 0
        ISDU = 0
        ProcessDataIn = 1
        PD_in = 1
        ProcessDataOut = 2
        PD_out = 2
    End Enum

    Public Enum eComplexDataType
        SimpleDatatype = 0
        SimpleDT = 0
        RecordT = 1
        ArrayT = 2
    End Enum

    ''' <summary>
    ''' none is what SimpleType returns for every IODD type it does not map, records and arrays
    ''' included.
    ''' </summary>
    Public Enum eSimpleDataTypeT
        none = 0
        BooleanT
        UIntegerT
        IntegerT
        Float32T
        StringT
        OctetStringT
        TimeT
        TimeSpanT
    End Enum

    ''' <summary>
    ''' Abbr stays "" when the code is empty or missing from the unit table; code is kept either
    ''' way.
    ''' </summary>
    Public Class clsUnit
        Public code As String = ""
        Public Abbr As String = ""
    End Class

    Public Class clsSingleValue
        Public Value As String = ""
        Public Name As String = ""
    End Class

    Public Class clsValueRange
        Public lowerValue As String = ""
        Public upperValue As String = ""
        Public Name As String = ""
    End Class

    ''' <summary>
    ''' bitLength is overwritten by BitLengthOf in MakeSimple; SingleValue and ValueRange stay
    ''' Nothing when the IODD lists none.
    ''' </summary>
    Public Class clsSimpleDatatype
        Public SimpleDataTypeT As eSimpleDataTypeT = eSimpleDataTypeT.none
        Public bitLength As Integer = 0
        Public fixedLength As Integer = 0
        Public encoding As clsIODD.eEncoding = clsIODD.eEncoding.none
        Public SingleValue() As clsSingleValue = Nothing
        Public ValueRange() As clsValueRange = Nothing
    End Class

    Public Class clsRecordItem
        Public subindex As Integer = 0
        Public bitOffset As Integer = 0
        Public Name As String = ""
        Public Description As String = ""
        Public accessRightRestriction As clsIODD.eAccessRights = clsIODD.eAccessRights.none
        Public safeItem As Boolean = False
        Public SimpleDatatype As New clsSimpleDatatype
    End Class

    ''' <summary>
    ''' ComplexDataTypeT tells which part is filled: SimpleDataType for simple types, RecordItem for
    ''' records and arrays, where each array element gets one built item.
    ''' </summary>
    Public Class clsDatatype
        Public ComplexDataTypeT As eComplexDataType = eComplexDataType.SimpleDatatype
        Public bitLength As Integer = 0
        Public subindexAccessSupported As Boolean = True
        Public SimpleDataType As New clsSimpleDatatype
        Public RecordItem() As clsRecordItem = {}
    End Class

    ''' <summary>
    ''' index is what GetVariableByIndex matches; id is what GetVariable and GetRecordItem match.
    ''' </summary>
    Public Class clsVariable
        Public id As String = ""
        Public index As Integer = 0
        Public Name As String = ""
        Public Description As String = ""
        Public accessRights As clsIODD.eAccessRights = clsIODD.eAccessRights.none
        Public defaultValue As String = ""
        Public modifiesOtherVariables As Boolean = False
        Public IsCondition As Boolean = False
        Public Datatype As New clsDatatype
    End Class

    Public Class clsProcessDataIO
        Public id As String = ""
        Public Name As String = ""
        Public bitLength As Integer = 0
        Public Datatype As New clsDatatype
    End Class

    Public Class clsProcessData
        Public id As String = ""
        Public Condition As clsIODD.s_Condition
        Public ProcessDataIn As New clsProcessDataIO
        Public ProcessDataOut As New clsProcessDataIO
    End Class

    Public Class clsProcessDataInfo
        Public displayFormat As String = ""
        Public gradient As String = ""
        Public offset As String = ""
        Public unit As New clsUnit
    End Class

    Public Class clsProcessDataRecordItemInfo
        Inherits clsProcessDataInfo
        Public subindex As String = ""
    End Class

    Public Class clsProcessDataRef
        Public processDataId As String = ""
        Public ProcessDataInfo As New clsProcessDataInfo
        Public ProcessDataRecordItemInfo() As clsProcessDataRecordItemInfo = {}
    End Class

    ''' <summary>
    ''' menuId is set only for menu references; for other entries it is "".
    ''' </summary>
    Public Class clsUIRef
        Public menuId As String = ""
        Public variableId As String = ""
        Public subindex As Integer = 0
        Public Condition As clsIODD.s_Condition
        Public displayFormat As String = ""
        Public gradient As String = ""
        Public offset As String = ""
        Public buttonValue As String = ""
        Public accessRightRestriction As clsIODD.eAccessRights = clsIODD.eAccessRights.none
        Public unit As New clsUnit
    End Class

    Public Class clsMenu
        Public id As String = ""
        Public Name As String = ""
        Public UIRef() As clsUIRef = {}
    End Class

    ''' <summary>
    ''' A menu id is Nothing when the role has no such menu.
    ''' </summary>
    Public Class clsRoleMenuSet
        Public identificationMenuId As String = Nothing
        Public parameterMenuId As String = Nothing
        Public observationMenuId As String = Nothing
        Public diagnosisMenuId As String = Nothing
    End Class

    ''' <summary>
    ''' ProcessDataRefCollection stays Nothing when the IODD has none, while MenuCollection defaults
    ''' to an empty array.
    ''' </summary>
    Public Class clsUserInterface
        Public ProcessDataRefCollection() As clsProcessDataRef = Nothing
        Public MenuCollection() As clsMenu = {}
        Public ObserverRoleMenuSet As New clsRoleMenuSet
        Public MaintenanceRoleMenuSet As New clsRoleMenuSet
        Public SpecialistRoleMenuSet As New clsRoleMenuSet
    End Class

    Public Class clsEvent
        Public code As UInteger = 0
        Public Name As String = ""
        Public Description As String = ""
    End Class

    ''' <summary>
    ''' An ISDU error: code 0x80 (device application error) and its additional code.
    ''' </summary>
    Public Class clsErrorType
        Public code As UInteger = &H80
        Public additionalCode As UInteger = 0
        Public Name As String = ""
        Public Description As String = ""
    End Class

    ''' <summary>
    ''' ProcessDataCollection stays Nothing when the IODD defines no process data, and
    ''' GetSimpleDataType then finds nothing for process data.
    ''' </summary>
    Public Class clsDeviceFunction
        Public VariableCollection() As clsVariable = {}
        Public ProcessDataCollection() As clsProcessData = Nothing
        Public UserInterface As New clsUserInterface
        Public EventCollection() As clsEvent = {}
        Public ErrorTypeCollection() As clsErrorType = {}

        Public Function GetVariable(ByVal variableId As String) As clsVariable
            For Each v In VariableCollection
                If v.id = variableId Then Return v
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Returns the first match; ReadFunction orders standard variables, then the overlay, then
        ''' the IODD's own, so an earlier one hides a later one with the same index.
        ''' </summary>
        Public Function GetVariableByIndex(ByVal index As Integer) As clsVariable
            For Each v In VariableCollection
                If v.index = index Then Return v
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' Nothing for an unknown variable or subindex; a simple-type variable has no record items,
        ''' so this always gives Nothing for it.
        ''' </summary>
        Public Function GetRecordItem(ByVal variableId As String, ByVal subindex As Integer) As clsRecordItem
            Dim v As clsVariable = GetVariable(variableId)
            If IsNothing(v) Then Return Nothing
            For Each ri In v.Datatype.RecordItem
                If ri.subindex = subindex Then Return ri
            Next
            Return Nothing
        End Function

        ''' <summary>
        ''' The simple data type of a parameter (by index) or of a process data layout entry;
        ''' subindex 0 of a simple type is the value itself. Nothing when there is none.
        ''' </summary>
        Public Function GetSimpleDataType(ByVal varType As eVarType, ByVal index As Integer, ByVal subindex As Integer) As clsSimpleDatatype
            ' A parameter contributes at most one data type; process data contributes one per
            ' layout in collection order, each with its In or Out side.
            Dim dts As New List(Of clsDatatype)
            If varType = eVarType.Parameter Then
                Dim v As clsVariable = GetVariableByIndex(index)
                If Not IsNothing(v) Then dts.Add(v.Datatype)
            ElseIf Not IsNothing(ProcessDataCollection) Then
                For Each pd In ProcessDataCollection
                    dts.Add(If(varType = eVarType.ProcessDataIn, pd.ProcessDataIn, pd.ProcessDataOut).Datatype)
                Next
            End If
            ' The first match across layouts wins: with a first record layout of subindices 1 to 3
            ' and a second simple one, subindex 2 gives item 2 of the first, subindex 0 gives the
            ' second's simple type.
            For Each dt In dts
                If dt.ComplexDataTypeT = eComplexDataType.SimpleDatatype Then
                    If subindex = 0 Then Return dt.SimpleDataType
                Else
                    For Each ri In dt.RecordItem
                        If ri.subindex = subindex Then Return ri.SimpleDatatype
                    Next
                End If
            Next
            Return Nothing
        End Function
    End Class

    Public Class clsDeviceVariant
        Public productId As String = ""
        Public Name As String = ""
        Public Description As String = ""
        Public deviceSymbol As Image = Nothing
    End Class

    Public Class clsDeviceIdentity
        Public vendorId As Integer = 0
        Public vendorName As String = ""
        Public deviceId As Integer = 0
        Public VendorText As String = ""
        Public VendorUrl As String = ""
        Public VendorLogo As Image = Nothing
        Public DeviceVariantCollection() As clsDeviceVariant = {}
    End Class

    Public Class clsProfileBody
        Public DeviceIdentity As New clsDeviceIdentity
        Public DeviceFunction As New clsDeviceFunction
    End Class

    Public Class clsWire
        Public Name As String = ""
        Public wireFunction As clsIODD.eWireFunction = clsIODD.eWireFunction.notDefined
        Public color As clsIODD.eWireColor = clsIODD.eWireColor.none
    End Class

    Public Class clsConnection
        Public ProductRef() As String = {}
        Public ConnectionSymbolImg As Image = Nothing
        Public Description As String = ""
        ''' <summary>
        ''' Each wire gets its own clsWire instance.
        ''' </summary>
        Public Wire1, Wire2, Wire3, Wire4, Wire5, Wire6, Wire7, Wire8, Wire9 As New clsWire
    End Class

    Public Class clsPhysicalLayer
        Public bitrate As String = ""
        Public minCycleTime As String = ""
        Public sioSupported As Boolean = False
        Public Connection() As clsConnection = {}
    End Class

    Public Class clsTransportLayer
        Public PhysicalLayer As New clsPhysicalLayer
    End Class

    Public Class clsCommNetworkProfile
        Public TransportLayer As New clsTransportLayer
    End Class

    ''' <summary>
    ''' A device GUI plug-in of the device type; nothing in the program loads one.
    ''' </summary>
    Public Class clsDeviceGUI
        Public ucIODI As IOLDT_IODI.clsUcIODI = Nothing
    End Class
#End Region

    ''' <summary>
    ''' ProfileBody and CommNetworkProfile are filled by the constructor's Read steps from the IODD.
    ''' </summary>
    Public ProfileBody As New clsProfileBody
    Public CommNetworkProfile As New clsCommNetworkProfile
    Public DocumentInfo As clsIODD.s_DocumentInfo
    Public IOLCommNetProfile As clsIOLCommNetProfile
    Public UsedIODD As String = ""
    Public DeviceGUI As clsDeviceGUI = Nothing

    ''' <summary>
    ''' Kept so that the builders below can resolve texts, data types, standard variables and units
    ''' after construction.
    ''' </summary>
    Private IODD As clsIODD
    Private Std As clsIODD
    Private Units As Dictionary(Of String, String)
    Private Language As clsText.e_Language

    ''' <summary>
    ''' Builds the type from a fully read IODD. Std is the read standard definitions (variables,
    ''' error types, events), Units maps unit codes to abbreviations.
    ''' </summary>
    Public Sub New(ByVal IODD As clsIODD, ByVal UsedIODD As String, ByVal Std As clsIODD,
                   ByVal Units As Dictionary(Of String, String), ByVal Language As clsText.e_Language)
        ' These fields must be set before the Read calls, which use them through Txt, Unit,
        ' FindDatatype and MakeStdVariable.
        Me.IODD = IODD
        Me.Std = Std
        Me.Units = Units
        Me.Language = Language
        Me.UsedIODD = UsedIODD
        IOLCommNetProfile = IODD.IOLCommNetProfile
        DocumentInfo = IODD.DocumentInfo
        ReadIdentity()
        ReadFunction()
        ReadCommNetworkProfile()
    End Sub

#Region "Aufbau"
    ''' <summary>
    ''' Texts resolve in this IODD unless a source is passed; standard variables pass Std so their
    ''' text ids are looked up where they are defined.
    ''' </summary>
    Private Function Txt(ByVal t As clsIODD.s_TextRef, Optional ByVal Source As clsIODD = Nothing) As String
        Return Text(If(Source, IODD), t, Language)
    End Function

    Private Shared Function Text(ByVal Source As clsIODD, ByVal t As clsIODD.s_TextRef, ByVal Language As clsText.e_Language) As String
        ' An empty text id, or a source with no loaded languages, gives "" without a lookup.
        If t.textId = "" OrElse IsNothing(Source.ExternalTextCollection.Language) Then Return ""
        Return xLib.GetInternationalText(t.textId, Language, Source.ExternalTextCollection)
    End Function

    Private Function Unit(ByVal code As String) As clsUnit
        Dim u As New clsUnit With {.code = code}
        If code <> "" AndAlso Not IsNothing(Units) AndAlso Units.ContainsKey(code) Then u.Abbr = Units(code)
        Return u
    End Function

    ''' <summary>
    ''' Variant texts are resolved once, in Language; a missing variant collection becomes an empty
    ''' array.
    ''' </summary>
    Private Sub ReadIdentity()
        With IODD.ProfileBody.DeviceIdentity
            ProfileBody.DeviceIdentity.vendorId = .vendorId
            ProfileBody.DeviceIdentity.vendorName = .vendorName
            ProfileBody.DeviceIdentity.deviceId = .deviceId
            ProfileBody.DeviceIdentity.VendorText = Txt(.VendorText)
            ProfileBody.DeviceIdentity.VendorUrl = Txt(.VendorUrl)
            ProfileBody.DeviceIdentity.VendorLogo = .VendorLogoImg
            Dim vs As New List(Of clsDeviceVariant)
            If Not IsNothing(.DeviceVariantCollection) Then
                For Each v In .DeviceVariantCollection
                    vs.Add(New clsDeviceVariant With {.productId = v.productId, .Name = Txt(v.Name), .Description = Txt(v.Description),
                                                      .deviceSymbol = v.deviceSymbolImg})
                Next
            End If
            ProfileBody.DeviceIdentity.DeviceVariantCollection = vs.ToArray
        End With
    End Sub

    ''' <summary>
    ''' Searches only Source's own data type collection, so a reference in a standard variable is
    ''' looked up in Std. On an empty id, no collection or no match it returns False and leaves dt
    ''' as passed.
    ''' </summary>
    Private Function FindDatatype(ByVal Source As clsIODD, ByVal datatypeId As String, ByRef dt As clsIODD.s_Datatype) As Boolean
        If datatypeId = "" OrElse IsNothing(Source.ProfileBody.DeviceFunction.DatatypeCollection) Then Return False
        For Each d In Source.ProfileBody.DeviceFunction.DatatypeCollection
            If d.id = datatypeId Then dt = d : Return True
        Next
        Return False
    End Function

    Private Function SimpleType(ByVal t As clsIODD.eDataTypeT) As eSimpleDataTypeT
        Select Case t
            Case clsIODD.eDataTypeT.BooleanT : Return eSimpleDataTypeT.BooleanT
            Case clsIODD.eDataTypeT.UIntegerT : Return eSimpleDataTypeT.UIntegerT
            Case clsIODD.eDataTypeT.IntegerT : Return eSimpleDataTypeT.IntegerT
            Case clsIODD.eDataTypeT.Float32T : Return eSimpleDataTypeT.Float32T
            Case clsIODD.eDataTypeT.StringT : Return eSimpleDataTypeT.StringT
            Case clsIODD.eDataTypeT.OctetStringT : Return eSimpleDataTypeT.OctetStringT
            Case clsIODD.eDataTypeT.TimeT : Return eSimpleDataTypeT.TimeT
            Case clsIODD.eDataTypeT.TimeSpanT : Return eSimpleDataTypeT.TimeSpanT
            Case Else : Return eSimpleDataTypeT.none
        End Select
    End Function

    ''' <summary>
    ''' Bit length of a simple type as it stands in the octet stream.
    ''' </summary>
    Public Shared Function BitLengthOf(ByVal s As clsSimpleDatatype) As Integer
        Select Case s.SimpleDataTypeT
            Case eSimpleDataTypeT.BooleanT : Return 1
            Case eSimpleDataTypeT.Float32T : Return 32
            Case eSimpleDataTypeT.TimeT, eSimpleDataTypeT.TimeSpanT : Return 64
            Case eSimpleDataTypeT.StringT, eSimpleDataTypeT.OctetStringT : Return s.fixedLength * 8
            Case Else : Return s.bitLength
        End Select
    End Function

    Private Function MakeSimple(ByVal Source As clsIODD, ByVal t As clsIODD.eDataTypeT, ByVal bitLength As Integer, ByVal fixedLength As Integer,
                                ByVal enc As clsIODD.eEncoding, ByVal sv() As clsIODD.s_SingleValue, ByVal vr() As clsIODD.s_ValueRange) As clsSimpleDatatype
        ' Fields are copied as given; bitLength is normalised by BitLengthOf at the end, so
        ' strings carry fixedLength * 8.
        Dim s As New clsSimpleDatatype With {.SimpleDataTypeT = SimpleType(t), .bitLength = bitLength, .fixedLength = fixedLength, .encoding = enc}
        If Not IsNothing(sv) AndAlso sv.Length > 0 Then
            ' Value names resolve in Source, the file that defines them.
            s.SingleValue = sv.Select(Function(x) New clsSingleValue With {.Value = x.value, .Name = Txt(x.Name, Source)}).ToArray
        End If
        If Not IsNothing(vr) AndAlso vr.Length > 0 Then
            s.ValueRange = vr.Select(Function(x) New clsValueRange With {.lowerValue = x.lowerValue, .upperValue = x.upperValue, .Name = Txt(x.Name, Source)}).ToArray
        End If
        s.bitLength = BitLengthOf(s)
        Return s
    End Function

    Private Function MakeSimple(ByVal Source As clsIODD, ByVal s As clsIODD.s_SimpleDatatype, ByVal ref As clsIODD.s_DatatypeRef) As clsSimpleDatatype
        Dim d As clsIODD.s_Datatype
        ' A reference that resolves in Source takes priority; otherwise the inline simple type is
        ' used.
        If FindDatatype(Source, ref.datatypeId, d) Then Return MakeSimple(Source, d.xsitype, d.bitLength, d.fixedLength, d.encoding, d.SingleValue, d.ValueRange)
        Return MakeSimple(Source, s.xsitype, s.bitLength, s.fixedLength, s.encoding, s.SingleValue, s.ValueRange)
    End Function

    Private Function MakeDatatype(ByVal Source As clsIODD, ByVal d As clsIODD.s_Datatype, ByVal ref As clsIODD.s_DatatypeRef) As clsDatatype
        Dim r As clsIODD.s_Datatype
        ' Same rule as for simple types: a resolvable reference replaces the inline definition.
        If FindDatatype(Source, ref.datatypeId, r) Then d = r
        ' Access by subindex counts as supported when the IODD says so or the type is none.
        Dim dt As New clsDatatype With {.subindexAccessSupported = d.subindexAccessSupported Or d.xsitype = clsIODD.eDataTypeT.none}
        Select Case d.xsitype
            Case clsIODD.eDataTypeT.RecordT
                dt.ComplexDataTypeT = eComplexDataType.RecordT
                ' A record's bitLength is taken from the IODD, not summed from its items.
                dt.bitLength = d.bitLength
                Dim items As New List(Of clsRecordItem)
                If Not IsNothing(d.RecordItem) Then
                    For Each ri In d.RecordItem
                        ' bitOffset goes through Val, so a non-numeric text gives offset 0.
                        items.Add(New clsRecordItem With {.subindex = ri.subindex, .bitOffset = CInt(Val(ri.bitOffset)), .Name = Txt(ri.Name, Source),
                                  .Description = Txt(ri.Description, Source), .accessRightRestriction = ri.accessRightRestriction,
                                  .safeItem = ri.safeItem, .SimpleDatatype = MakeSimple(Source, ri.SimpleDatatype, ri.DatatypeRef)})
                    Next
                End If
                dt.RecordItem = items.ToArray
            Case clsIODD.eDataTypeT.ArrayT
                ' Element 1 stands first in the octet stream, so it has the highest bit offset.
                dt.ComplexDataTypeT = eComplexDataType.ArrayT
                Dim e As clsSimpleDatatype = MakeSimple(Source, d.SimpleDatatype, d.DatatypeRef)
                ' Worked example: count 3 of an 8-bit UIntegerT gives bitLength 24 and items 1, 2,
                ' 3 at offsets 16, 8, 0. All items share one element type instance, and a negative
                ' count yields no items.
                dt.bitLength = d.count * e.bitLength
                dt.RecordItem = Enumerable.Range(1, Math.Max(d.count, 0)).Select(Function(i) New clsRecordItem With {
                    .subindex = i, .bitOffset = (d.count - i) * e.bitLength, .Name = i.ToString, .SimpleDatatype = e}).ToArray
            Case Else
                ' Any other type is simple, and the data type's bitLength follows the normalised
                ' simple type.
                dt.SimpleDataType = MakeSimple(Source, d.xsitype, d.bitLength, d.fixedLength, d.encoding, d.SingleValue, d.ValueRange)
                dt.bitLength = dt.SimpleDataType.bitLength
        End Select
        Return dt
    End Function

    ''' <summary>
    ''' Names, descriptions and data type references all resolve in Source.
    ''' </summary>
    Private Function MakeVariable(ByVal Source As clsIODD, ByVal v As clsIODD.s_Variable) As clsVariable
        Return New clsVariable With {.id = v.id, .index = v.index, .Name = Txt(v.Name, Source), .Description = Txt(v.Description, Source),
            .accessRights = v.accessRights, .defaultValue = v.defaultValue, .modifiesOtherVariables = v.modifiesOtherVariables,
            .IsCondition = v._IsCondition, .Datatype = MakeDatatype(Source, v.Datatype, v.DatatypeRef)}
    End Function

    ''' <summary>
    ''' A standard variable, restricted to the single values that the reference names.
    ''' </summary>
    Private Function MakeStdVariable(ByVal r As clsIODD.s_StdVariableRef) As clsVariable
        ' Nothing when there are no standard definitions or the id is not among them, and
        ' ReadFunction then drops the reference.
        If IsNothing(Std) OrElse IsNothing(Std.ProfileBody.DeviceFunction.VariableCollection.Variable) Then Return Nothing
        For Each sv In Std.ProfileBody.DeviceFunction.VariableCollection.Variable
            If sv.id = r.id Then
                ' MakeVariable builds new objects on each call, so the edits below do not touch
                ' the standard definitions.
                Dim v As clsVariable = MakeVariable(Std, sv)
                ' The reference's default replaces the standard one only when non-empty.
                If r.defaultValue <> "" Then v.defaultValue = r.defaultValue
                v.IsCondition = r._IsCondition
                Dim s As clsSimpleDatatype = v.Datatype.SimpleDataType
                ' Keeps only the standard values the reference lists: standard values 0, 1, 2 with
                ' references to 0 and 2 leave 0 and 2. Skipped when either side is missing.
                If Not IsNothing(r.StdSingleValueRef) AndAlso Not IsNothing(s.SingleValue) Then
                    Dim Allowed = r.StdSingleValueRef.Select(Function(x) x.value).ToList
                    s.SingleValue = s.SingleValue.Where(Function(x) Allowed.Contains(x.Value)).ToArray
                End If
                If Not IsNothing(r.SingleValue) Then
                    ' The reference's own values are appended after the kept ones, with names
                    ' resolved in this IODD, where the reference is written.
                    s.SingleValue = If(s.SingleValue, {}).Concat(MakeSimple(IODD, clsIODD.eDataTypeT.none, 0, 0, 0, r.SingleValue, Nothing).SingleValue).ToArray
                End If
                ' Value ranges given in the reference replace the standard ones.
                If Not IsNothing(r.ValueRange) Then s.ValueRange = MakeSimple(IODD, clsIODD.eDataTypeT.none, 0, 0, 0, Nothing, r.ValueRange).ValueRange
                Return v
            End If
        Next
        Return Nothing
    End Function

    Private Function MakeUIRef(ByVal u As clsIODD.s_UIRef) As clsUIRef
        Return New clsUIRef With {.menuId = If(u.type = clsIODD.eUIRef.MenuRef, u.menuId, ""), .variableId = u.variableId, .subindex = u.subindex,
            .Condition = u.Condition, .displayFormat = u.displayFormat, .gradient = u.gradient, .offset = u.offset,
            .buttonValue = u.buttonValue, .accessRightRestriction = u.accessRightRestriction, .unit = Unit(u.unitCode)}
    End Function

    ''' <summary>
    ''' Empty menu ids become Nothing, as clsRoleMenuSet promises.
    ''' </summary>
    Private Function MakeMenuSet(ByVal s As clsIODD.s_MenuSet) As clsRoleMenuSet
        Return New clsRoleMenuSet With {.identificationMenuId = If(s.identificationMenuId = "", Nothing, s.identificationMenuId),
            .parameterMenuId = If(s.parameterMenuId = "", Nothing, s.parameterMenuId),
            .observationMenuId = If(s.observationMenuId = "", Nothing, s.observationMenuId),
            .diagnosisMenuId = If(s.diagnosisMenuId = "", Nothing, s.diagnosisMenuId)}
    End Function

    ''' <summary>
    ''' Names and data type references resolve in this IODD.
    ''' </summary>
    Private Function MakePDIO(ByVal p As clsIODD.s_ProcessDataIO) As clsProcessDataIO
        Return New clsProcessDataIO With {.id = p.id, .Name = Txt(p.Name), .bitLength = p.bitLength, .Datatype = MakeDatatype(IODD, p.Datatype, p.DatatypeRef)}
    End Function

    Private Sub ReadFunction()
        Dim F As clsIODD.s_DeviceFunction = IODD.ProfileBody.DeviceFunction
        Dim DF As clsDeviceFunction = ProfileBody.DeviceFunction
        Dim vars As New List(Of clsVariable)
        ' Order matters: standard variables first, then the direct parameter overlay, then the
        ' IODD's own, because the lookups by id and index return the first match.
        If Not IsNothing(F.VariableCollection.StdVariableRef) Then
            For Each r In F.VariableCollection.StdVariableRef
                Dim v As clsVariable = MakeStdVariable(r)
                If Not IsNothing(v) Then vars.Add(v)
            Next
        End If
        ' The overlay is added only when it has an id.
        If F.VariableCollection.DirectParameterOverlay.id <> "" Then vars.Add(MakeVariable(IODD, F.VariableCollection.DirectParameterOverlay))
        If Not IsNothing(F.VariableCollection.Variable) Then
            For Each v In F.VariableCollection.Variable
                vars.Add(MakeVariable(IODD, v))
            Next
        End If
        DF.VariableCollection = vars.ToArray

        ' Left as Nothing when the IODD has no process data.
        If Not IsNothing(F.ProcessDataCollection) Then
            DF.ProcessDataCollection = F.ProcessDataCollection.Select(Function(p) New clsProcessData With {.id = p.id, .Condition = p.Condition,
                .ProcessDataIn = MakePDIO(p.ProcessDataIn), .ProcessDataOut = MakePDIO(p.ProcessDataOut)}).ToArray
        End If

        With F.UserInterface
            If Not IsNothing(.ProcessDataRefCollection) Then
                ' Missing record item infos become empty arrays; each unit code gets its
                ' abbreviation through Unit.
                DF.UserInterface.ProcessDataRefCollection = .ProcessDataRefCollection.Select(Function(p) New clsProcessDataRef With {
                    .processDataId = p.processDataId,
                    .ProcessDataInfo = New clsProcessDataInfo With {.displayFormat = p.ProcessDataInfo.displayFormat, .gradient = p.ProcessDataInfo.gradient,
                                                                    .offset = p.ProcessDataInfo.offset, .unit = Unit(p.ProcessDataInfo.unitCode)},
                    .ProcessDataRecordItemInfo = If(p.ProcessDataRecordItemInfo, {}).Select(Function(i) New clsProcessDataRecordItemInfo With {
                        .subindex = i.subindex, .displayFormat = i.displayFormat, .gradient = i.gradient, .offset = i.offset, .unit = Unit(i.unitCode)}).ToArray}).ToArray
            End If
            If Not IsNothing(.MenuCollection) Then
                DF.UserInterface.MenuCollection = .MenuCollection.Select(Function(m) New clsMenu With {.id = m.id, .Name = Txt(m.Name),
                    .UIRef = If(m.UIRef, {}).Select(Function(u) MakeUIRef(u)).ToArray}).ToArray
            End If
            DF.UserInterface.ObserverRoleMenuSet = MakeMenuSet(.ObserverRoleMenuSet)
            DF.UserInterface.MaintenanceRoleMenuSet = MakeMenuSet(.MaintenanceRoleMenuSet)
            DF.UserInterface.SpecialistRoleMenuSet = MakeMenuSet(.SpecialistRoleMenuSet)
        End With

        ' Events the IODD defines come first; then each standard event whose code a StdEventRef
        ' names. A code not in Std adds nothing, and a code both defined and referenced appears
        ' twice.
        Dim evs As New List(Of clsEvent)(StdEventCollection(IODD, Language))
        If Not IsNothing(F.EventCollection.StdEventRef) Then
            evs.AddRange(StdEventCollection(Std, Language).Where(Function(e) F.EventCollection.StdEventRef.Any(Function(r) r.code = e.code)))
        End If
        DF.EventCollection = evs.ToArray

        Dim ets As New List(Of clsErrorType)(StdErrorCollection(IODD, Language))
        If Not IsNothing(F.ErrorTypeCollection.StdErrorTypeRef) Then
            ' Standard error types are matched by additionalCode alone.
            ets.AddRange(StdErrorCollection(Std, Language).Where(Function(e) F.ErrorTypeCollection.StdErrorTypeRef.Any(Function(r) r.additionalCode = e.additionalCode)))
        End If
        DF.ErrorTypeCollection = ets.ToArray
    End Sub

    Private Function MakeWire(ByVal w As clsIODD.s_Wire) As clsWire
        Return New clsWire With {.Name = Txt(w.Name), .wireFunction = w.wireFunction, .color = w.color}
    End Function

    Private Sub ReadCommNetworkProfile()
        With IODD.CommNetworkProfile.TransportLayers.PhysicalLayer
            CommNetworkProfile.TransportLayer.PhysicalLayer.bitrate = .baudrate
            CommNetworkProfile.TransportLayer.PhysicalLayer.minCycleTime = .minCycleTime
            CommNetworkProfile.TransportLayer.PhysicalLayer.sioSupported = .sioSupported
            If Not IsNothing(.Connection) Then
                ' A missing ProductRef becomes an empty array, so GetConnection can search every
                ' connection.
                CommNetworkProfile.TransportLayer.PhysicalLayer.Connection = .Connection.Select(Function(c) New clsConnection With {
                    .ProductRef = If(c.ProductRef, {}), .ConnectionSymbolImg = c.ConnectionSymbolImg,
                    .Description = Txt(c.Description), .Wire1 = MakeWire(c.Wire1), .Wire2 = MakeWire(c.Wire2), .Wire3 = MakeWire(c.Wire3),
                    .Wire4 = MakeWire(c.Wire4), .Wire5 = MakeWire(c.Wire5), .Wire6 = MakeWire(c.Wire6), .Wire7 = MakeWire(c.Wire7),
                    .Wire8 = MakeWire(c.Wire8), .Wire9 = MakeWire(c.Wire9)}).ToArray
            End If
        End With
    End Sub
#End Region

    ''' <summary>
    ''' The connection that names the product of variant VariantIndex, else the first one, else Nothing.
    ''' </summary>
    Public Function GetConnection(ByVal VariantIndex As Integer) As clsConnection
        Dim cs As clsConnection() = CommNetworkProfile.TransportLayer.PhysicalLayer.Connection
        ' Connection is never Nothing, since it defaults to an empty array and is only replaced by
        ' a built one.
        If cs.Length = 0 Then Return Nothing
        ' An out-of-range index, such as -1, or a variant whose product id no connection names,
        ' falls back to the first connection.
        If VariantIndex >= 0 And VariantIndex < ProfileBody.DeviceIdentity.DeviceVariantCollection.Length Then
            Dim pid As String = ProfileBody.DeviceIdentity.DeviceVariantCollection(VariantIndex).productId
            For Each c In cs
                If c.ProductRef.Contains(pid) Then Return c
            Next
        End If
        Return cs(0)
    End Function

    ''' <summary>
    ''' The events that Source (the standard definitions or an IODD) defines, with their texts.
    ''' </summary>
    Public Shared Function StdEventCollection(ByVal Source As clsIODD, ByVal Language As clsText.e_Language) As clsEvent()
        ' Nothing or an event-less source gives an empty array; texts resolve in Source itself,
        ' whether Std or a device IODD.
        If IsNothing(Source) OrElse IsNothing(Source.ProfileBody.DeviceFunction.EventCollection._Event) Then Return {}
        Return Source.ProfileBody.DeviceFunction.EventCollection._Event.Select(Function(e) New clsEvent With {.code = e.code,
            .Name = Text(Source, e.Name, Language), .Description = Text(Source, e.Description, Language)}).ToArray
    End Function

    ''' <summary>
    ''' The error types that Source (the standard definitions or an IODD) defines, with their texts.
    ''' </summary>
    Public Shared Function StdErrorCollection(ByVal Source As clsIODD, ByVal Language As clsText.e_Language) As clsErrorType()
        ' Only additionalCode is copied from the source, so code keeps its default 0x80 in every
        ' returned item.
        If IsNothing(Source) OrElse IsNothing(Source.ProfileBody.DeviceFunction.ErrorTypeCollection.ErrorType) Then Return {}
        Return Source.ProfileBody.DeviceFunction.ErrorTypeCollection.ErrorType.Select(Function(e) New clsErrorType With {.additionalCode = e.additionalCode,
            .Name = Text(Source, e.Name, Language), .Description = Text(Source, e.Description, Language)}).ToArray
    End Function
End Class
