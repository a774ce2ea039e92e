' Reads an IODD device description, an XML file, into the public structures of this class:
' identity, datatypes, variables, errors, events, process data, menus, network profile, texts and
' stamp. ReadIODD checks the file and its CRC, decodes UTF-8, drops a BOM and takes the revision
' from the root namespace. It then fills each section through xLib path queries and the Read*
' helpers, which count elements and grow arrays one slot at a time, addressing element n as
' "Name(n)". Variables are read before process data and menus, because ReadIODDCondition and the
' safety byte lengths look them up. ReadExternalTextDocument afterwards appends languages from a
' separate text document.
Imports IOLDT_C
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_C.modCommon
Imports IOLDT_IODI.iIODI
Imports System.IO
Imports System.Text
Imports System.Xml.Schema
Imports System.Xml

Public Class clsIODD

#Region "Variablen IODD"
    ''' <summary>
    ''' Starts as an empty array of length 0. ReadIODD resets it to one entry holding the IODD file
    ''' name. AddToAssociatedFiles then appends one entry per referenced logo, symbol, icon or
    ''' connection image, each with the result of its existence check.
    ''' </summary>
    Public AssociatedFiles(-1) As s_AssociatedFiles ' zusätzliche Info: Logos und Bilddateien
    ''' <summary>
    ''' Starts as the plain IOLink profile. ReadIODD sets its IOLRevision from the root namespace
    ''' and may swap in a wireless, function block, technology interface or safety profile object.
    ''' Each swap copies IOLRevision from the object being replaced, so the revision survives the
    ''' swap.
    ''' </summary>
    Public IOLCommNetProfile As New clsIOLCommNetProfile( _
        eIOLCommNetProfile.IOLink, "")

    'Klasse clsIODD
    Public Enum eDataTypeT
        ''' <summary>
        ''' GetDataTypeT turns the xsi:type attribute into this enum with Enum.Parse by member name,
        ''' so each name must match the attribute text exactly. An empty attribute gives none (0).
        ''' </summary>
        none
        RecordT
        ArrayT
        BooleanT
        UIntegerT
        IntegerT
        Float32T
        TimeSpanT
        TimeT
        StringT
        OctetStringT
        ProcessDataInUnionT
        ProcessDataOutUnionT
        ProcessDataUnionT
    End Enum
    ''' <summary>
    ''' Parsed by name in GetAccessRights. ReadOnly and WriteOnly share the values of ro and wo, so
    ''' the attribute texts "ReadOnly" and "ro" give the same value.
    ''' </summary>
    Public Enum eAccessRights
        none
        rw
        ro
        wo 'ro and wo not defined in ISO15745 Part 1
        [ReadOnly] = ro
        [WriteOnly] = wo
    End Enum
    Public Enum eEncoding
        none
        UTF8
        USASCII
    End Enum
    ''' <summary>
    ''' GetWireColor parses the color attribute by member name. Reserved shares the value of none,
    ''' so an absent color and the text "Reserved" both give 0.
    ''' </summary>
    Public Enum eWireColor
        none
        BK
        BN
        RD
        OG
        YE
        GN
        BU
        VT
        GY
        WH
        PK
        GD
        TQ
        SR
        Reserved = none
    End Enum
    ''' <summary>
    ''' Numbering starts at 1, so a default s_Wire holds 0, which matches no member until
    ''' GetWireFunction runs. The XML texts "L+", "L-" and "C/Q" are not valid member names, so
    ''' GetWireFunction maps them with a Select instead of Enum.Parse.
    ''' </summary>
    Public Enum eWireFunction
        NC = 1
        Lplus
        Lminus
        P24
        N24
        Other
        CQ
        notDefined
        Reserved = notDefined
    End Enum
    ''' <summary>
    ''' Filled by GetConnectionTypeT from xsi:type. The XML texts "M12-4ConnectionT" and
    ''' "M12-5ConnectionT" contain a hyphen, so they are mapped onto the underscore names.
    ''' </summary>
    Public Enum eConnectionTypeT
        none
        M5ConnectionT
        M8ConnectionT
        M12_4ConnectionT
        M12_5ConnectionT
        OtherConnectionT
        CableConnectionT
    End Enum
    ''' <summary>
    ''' Records which helper produced an s_UIRef: ReadIODDUIVariableRefs, ReadIODDUIRecordItemRefs
    ''' or ReadIODDUIMenuRefs.
    ''' </summary>
    Public Enum eUIRef
        UIVariableRef
        UIRecordItemRef
        MenuRef
    End Enum
    Public Structure s_DocumentInfo
        Dim version As String
        Dim releaseDate As String
        Dim copyright As String
    End Structure
    Public Structure s_ISO15745Reference
        Dim ISO15745Part As Integer
        Dim ISO15745Edition As Integer
        Dim ProfileTechnology As String
    End Structure
    Public Structure s_ProfileHeader
        Dim ProfileIdentification As String
        Dim ProfileRevision As String
        Dim ProfileName As String
        Dim ProfileSource As String
        Dim ProfileClassID As String
        Dim ISO15745Reference As s_ISO15745Reference
    End Structure
    ''' <summary>
    ''' Holds only the textId of a Name, Description or similar element. The text values themselves
    ''' are read into ExternalTextCollection, whose Text entries carry an id and a value.
    ''' </summary>
    Public Structure s_TextRef
        Dim textId As String
    End Structure
    Public Structure s_DeviceVariant
        Dim productId As String
        Dim hardwareRevision As String
        Dim firmwareRevision As String
        Dim deviceSymbol As String
        Dim deviceSymbolImg As System.Drawing.Image
        Dim deviceIcon As String
        Dim deviceIconImg As System.Drawing.Image
        Dim Name As s_TextRef
        Dim Description As s_TextRef
    End Structure
    ''' <summary>
    ''' vendorId and deviceId are numbers converted with Val. Each DeviceVariant element adds one
    ''' entry to DeviceVariantCollection; its productId and revisions are read only when ReadIODD
    ''' runs with all True.
    ''' </summary>
    Public Structure s_DeviceIdentity
        Dim vendorId As Integer
        Dim vendorName As String
        Dim deviceId As Integer
        Dim VendorText As s_TextRef
        Dim VendorUrl As s_TextRef
        Dim VendorLogo As String
        Dim VendorLogoImg As System.Drawing.Image
        Dim DeviceFamily As s_TextRef
        Dim DeviceName As s_TextRef
        Dim DeviceVariantCollection() As s_DeviceVariant
    End Structure
    Public Structure s_Checker
        Dim Name As String
        Dim version As String
    End Structure
    Public Structure s_Stamp
        Dim crc As UInt32
        Dim Checker As s_Checker
    End Structure
    ''' <summary>
    ''' Per-subindex settings of a record variable: a default value and two flags. They are filled
    ''' by ReadIODDRecordItemInfos, or by ReadIODDRecordItemInfo for the direct parameter overlay.
    ''' </summary>
    Public Structure s_RecordItemInfo
        Dim subindex As Byte
        Dim defaultValue As String
        Dim modifiesOtherVariables As Boolean
        Dim excludedFromDataStorage As Boolean
    End Structure
    ''' <summary>
    ''' One Variable element. _IsCondition and _ConditionSubindex are not read from XML.
    ''' ReadIODDCondition sets them when a process data or menu condition names this id.
    ''' </summary>
    Public Structure s_Variable
        Dim id As String
        Dim index As UShort
        Dim accessRights As eAccessRights
        Dim defaultValue As String
        Dim dynamic As Boolean
        Dim modifiesOtherVariables As Boolean
        Dim excludedFromDataStorage As Boolean
        Dim mandatory As Boolean
        Dim Datatype As s_Datatype
        Dim DatatypeRef As s_DatatypeRef
        ''' <summary>
        ''' For the safety profile, ReadIODD reads the defaultValue of elements 0 and 1 of the
        ''' variable with index 16899 as the input and output safe byte counts.
        ''' </summary>
        Dim RecordItemInfo() As s_RecordItemInfo
        'ab 1.1
        Dim Name As s_TextRef
        Dim Description As s_TextRef
        Dim _IsCondition As Boolean
        ''' <summary>
        ''' Distinct non-zero subindices used by conditions on this variable. A condition with
        ''' subindex 0 only sets _IsCondition and adds nothing here.
        ''' </summary>
        Dim _ConditionSubindex() As Integer
    End Structure
    Public Structure s_VariableCollection
        Dim StdVariableRef() As s_StdVariableRef
        ''' <summary>
        ''' A single variable, not an array. ReadIODD fills it from StdDirectParameterRef on
        ''' revision V10 and from DirectParameterOverlay otherwise, and it fixes index to 1 and
        ''' mandatory to False. It is reset to Nothing unless exactly one such element exists.
        ''' </summary>
        Dim DirectParameterOverlay As s_Variable
        Dim Variable() As s_Variable
    End Structure
    ''' <summary>
    ''' Holds every datatype shape at once. ReadIODDDatatype fills only the fields that belong to
    ''' xsitype, for example count for ArrayT and RecordItem for RecordT, and the rest keep their
    ''' defaults.
    ''' </summary>
    Public Structure s_Datatype
        Dim xsitype As eDataTypeT
        Dim id As String
        Dim Name As s_TextRef
        Dim subindexAccessSupported As Boolean
        Dim count As Integer
        Dim SimpleDatatype As s_SimpleDatatype
        Dim DatatypeRef As s_DatatypeRef
        Dim SingleValue() As s_SingleValue
        Dim ValueRange() As s_ValueRange
        Dim bitLength As Integer
        Dim fixedLength As Integer
        Dim RecordItem() As s_RecordItem
        Dim encoding As eEncoding
        ''' <summary>
        ''' Linear search over RecordItem that returns the array position, not the subindex, or -1
        ''' when no item matches. Example: with items of subindex 1, 3 and 5, a request for 3
        ''' returns 1. RecordItem must not be Nothing, because Length is read directly.
        ''' </summary>
        Public Function findRecordItem(ByVal subindex As UInt16) As Integer
            For j As Integer = 0 To Me.RecordItem.Length - 1
                If Me.RecordItem(j).subindex = subindex Then Return j
            Next
            Return -1
        End Function
    End Structure
    Public Structure s_SimpleDatatype
        Dim xsitype As eDataTypeT
        Dim id As String
        Dim Name As s_TextRef
        Dim SingleValue() As s_SingleValue
        Dim ValueRange() As s_ValueRange
        Dim bitLength As Integer        'Datatype Unsigned Integer und Integer
        Dim fixedLength As Integer      'Datatype OctetString und StringT
        Dim encoding As eEncoding       'Datatype StringT
    End Structure
    Public Structure s_RecordItem
        Dim subindex As Byte
        ''' <summary>
        ''' Kept as the attribute text. ReadIODDProcessDataIO converts it with Val when it compares
        ''' offsets for safe bytes.
        ''' </summary>
        Dim bitOffset As String
        Dim accessRightRestriction As eAccessRights
        Dim SimpleDatatype As s_SimpleDatatype
        Dim DatatypeRef As s_DatatypeRef
        Dim Name As s_TextRef
        Dim Description As s_TextRef
        ''' <summary>
        ''' Not read from XML. ReadIODDProcessDataIO sets it for record items that lie in the
        ''' trailing safe bytes of the process data.
        ''' </summary>
        Dim safeItem As Boolean
    End Structure
    Public Structure s_DatatypeRef
        Dim datatypeId As String
    End Structure
    ''' <summary>
    ''' value keeps the attribute text as written; no numeric conversion happens while reading.
    ''' </summary>
    Public Structure s_SingleValue
        Dim Name As s_TextRef
        Dim value As String
    End Structure
    Public Structure s_ValueRange
        Dim Name As s_TextRef
        Dim upperValue As String
        Dim lowerValue As String
    End Structure
    Public Structure s_ProcessDataIO
        Dim id As String
        Dim Datatype As s_Datatype
        Dim DatatypeRef As s_DatatypeRef
        Dim bitLength As Integer
        Dim Name As s_TextRef
    End Structure
    ''' <summary>
    ''' Filled by ReadIODDCondition. value stays text. subindex is converted to Byte and is 0 when
    ''' absent, which ReadIODDCondition treats as a condition on the whole variable.
    ''' </summary>
    Public Structure s_Condition
        Dim variableId As String
        Dim subindex As Byte
        Dim value As String
    End Structure
    Public Structure s_ProcessData
        Dim id As String
        Dim Condition As s_Condition
        Dim ProcessDataIn As s_ProcessDataIO
        Dim ProcessDataOut As s_ProcessDataIO
    End Structure
    Public Structure s_UIVariableRef
        Dim gradient As String
        Dim offset As String
        Dim unitCode As String
        Dim accessRightRestriction As eAccessRights
        Dim displayFormat As String
        Dim buttonValue As String
        Dim variableId As String
    End Structure
    ''' <summary>
    ''' Display hints of a process data reference. gradient, offset and unitCode stay text, exactly
    ''' as in the XML.
    ''' </summary>
    Public Structure s_ProcessDataInfo
        Dim gradient As String
        Dim offset As String
        Dim unitCode As String
        Dim displayFormat As String
    End Structure
    Public Structure s_ProcessDataRecordItemInfo
        Dim gradient As String
        Dim offset As String
        Dim unitCode As String
        Dim displayFormat As String
        Dim subindex As String
    End Structure
    Public Structure s_ProcessDataRef
        Dim processDataId As String
        Dim ProcessDataInfo As s_ProcessDataInfo
        Dim ProcessDataRecordItemInfo() As s_ProcessDataRecordItemInfo
    End Structure
    Public Structure s_MenuRef
        Dim menuId As String
        Dim Condition As s_Condition
    End Structure
    Public Structure s_UIRecordItemRef
        Dim gradient As String
        Dim offset As String
        Dim unitCode As String
        Dim accessRightRestriction As eAccessRights
        Dim displayFormat As String
        Dim buttonValue As String
        Dim variableId As String
        Dim subindex As Byte
    End Structure
    ''' <summary>
    ''' Common shape for the three UI reference kinds, merged into one list; type tells which fields
    ''' are meaningful. Zeile and Spalte store the position of the element in the XML text.
    ''' ReadIODDUIRefs sorts by that position to restore document order across the three kinds.
    ''' </summary>
    Public Structure s_UIRef
        Dim type As eUIRef
        Dim gradient As String
        Dim offset As String
        Dim unitCode As String
        Dim accessRightRestriction As eAccessRights
        Dim displayFormat As String
        Dim buttonValue As String
        Dim variableId As String
        Dim subindex As Byte
        Dim menuId As String
        Dim Condition As s_Condition
        Dim Zeile As Integer
        Dim Spalte As Integer
    End Structure
    ''' <summary>
    ''' The three role menu sets hold only menu ids, which refer to entries of MenuCollection by
    ''' their id.
    ''' </summary>
    Public Structure s_UserInterface
        Dim ProcessDataRefCollection() As s_ProcessDataRef
        Dim MenuCollection() As s_Menu
        Dim ObserverRoleMenuSet As s_MenuSet
        Dim MaintenanceRoleMenuSet As s_MenuSet
        Dim SpecialistRoleMenuSet As s_MenuSet
    End Structure

    Public Structure s_Menu
        Dim id As String
        Dim Name As s_TextRef
        Dim UIRef() As s_UIRef
        Dim VariableRef() As s_UIVariableRef
        Dim MenuRef() As s_MenuRef
        Dim RecordItemRef() As s_UIRecordItemRef
    End Structure
    Public Structure s_MenuSet
        Dim identificationMenuId As String
        Dim parameterMenuId As String
        Dim observationMenuId As String
        Dim diagnosisMenuId As String
    End Structure
    Public Structure s_ErrorType
        Dim additionalCode As UInteger
        Dim Name As s_TextRef
        Dim Description As s_TextRef
    End Structure
    Public Structure s_StdErrorTypeRef
        Dim additionalCode As UInteger
    End Structure
    Public Structure s_ErrorTypeCollection
        Dim ErrorType() As s_ErrorType
        Dim StdErrorTypeRef() As s_StdErrorTypeRef
    End Structure
    Public Structure s_Event
        Dim code As UInt32
        Dim type As String
        Dim mode As String
        Dim Name As s_TextRef
        Dim Description As s_TextRef
        Dim UIRef() As s_UIRef
        Dim VariableRef() As s_UIVariableRef
    End Structure
    Public Structure s_StdEventRef
        Dim code As UInt32
    End Structure
    ''' <summary>
    ''' Named _Event because Event is a reserved word in Visual Basic.
    ''' </summary>
    Public Structure s_EventCollection
        Dim _Event() As s_Event
        Dim StdEventRef() As s_StdEventRef
    End Structure

    Public Structure s_StdSingleValueRef
        Dim value As String
    End Structure
    Public Structure s_StdValueRangeRef
        Dim lowerValue As String
        Dim upperValue As String
    End Structure
    ''' <summary>
    ''' A standard record item reference. It can carry standard value refs as well as its own single
    ''' values and ranges; ReadIODDStdRecordItemRefs reads all four lists.
    ''' </summary>
    Public Structure s_StdRecordItemRef
        Dim subindex As Byte
        Dim defaultValue As String
        Dim StdSingleValueRef() As s_StdSingleValueRef
        Dim StdValueRangeRef() As s_StdValueRangeRef
        Dim SingleValue() As s_SingleValue
        Dim ValueRange() As s_ValueRange
    End Structure
    ''' <summary>
    ''' _IsCondition and _ConditionSubindex follow the same rules as in s_Variable.
    ''' ReadIODDCondition reaches StdVariableRef only when no Variable and no direct parameter
    ''' overlay matched.
    ''' </summary>
    Public Structure s_StdVariableRef
        Dim id As String
        Dim defaultValue As String
        Dim fixedLengthRestriction As String
        Dim excludedFromDataStorage As Boolean
        Dim StdSingleValueRef() As s_StdSingleValueRef
        Dim StdValueRangeRef() As s_StdValueRangeRef
        Dim SingleValue() As s_SingleValue
        Dim ValueRange() As s_ValueRange
        Dim StdRecordItemRef() As s_StdRecordItemRef
        'ab 1.1
        Dim _IsCondition As Boolean
        Dim _ConditionSubindex() As Integer
    End Structure
    Public Structure s_SupportedAccessLocks
        Dim localUserInterface As Boolean
        Dim dataStorage As Boolean
        Dim parameter As Boolean
        Dim localParameterization As Boolean
    End Structure
    Public Structure s_Features
        Dim blockParameter As Boolean
        Dim dataStorage As Boolean
        Dim SupportedAccessLocks As s_SupportedAccessLocks
        Dim profileCharacteristic As String
    End Structure
    Public Structure s_DeviceFunction
        Dim Features As s_Features
        Dim DatatypeCollection() As s_Datatype
        Dim VariableCollection As s_VariableCollection
        Dim ProcessDataCollection() As s_ProcessData
        Dim ErrorTypeCollection As s_ErrorTypeCollection
        Dim EventCollection As s_EventCollection
        Dim UserInterface As s_UserInterface
    End Structure
    Public Structure s_ProfileBody
        Dim DeviceIdentity As s_DeviceIdentity
        Dim DeviceFunction As s_DeviceFunction
    End Structure

    'CommNetworkProfile
    'TransportLayers
    'PhysicalLayer
    Public Structure s_Connection
        Dim ConnectionTypeT As eConnectionTypeT
        Dim ProductRef() As String
        Dim ConnectionSymbol As String
        Dim ConnectionSymbolImg As System.Drawing.Image
        Dim Description As s_TextRef
        ''' <summary>
        ''' Wire1 to Wire9 are fixed fields rather than an array, so ReadIODD reads each wire in its
        ''' own block of three lookups.
        ''' </summary>
        Dim Wire1 As s_Wire
        Dim Wire2 As s_Wire
        Dim Wire3 As s_Wire
        Dim Wire4 As s_Wire
        Dim Wire5 As s_Wire
        Dim Wire6 As s_Wire
        Dim Wire7 As s_Wire
        Dim Wire8 As s_Wire
        Dim Wire9 As s_Wire
    End Structure
    ''' <summary>
    ''' An absent wire element reads as color none and wireFunction notDefined, because both Get
    ''' helpers map an empty attribute that way.
    ''' </summary>
    Public Structure s_Wire
        Dim color As eWireColor
        Dim wireFunction As eWireFunction
        Dim Name As s_TextRef
    End Structure
    Public Structure s_PhysicalLayer
        Dim physics As String
        Dim baudrate As String      'ab 1.1 bitrate
        Dim minCycleTime As String
        Dim sioSupported As Boolean
        Dim Connection() As s_Connection
        ''' <summary>
        ''' Set from Val of the attribute. The conversion to Byte accepts 0 to 255 and throws an
        ''' OverflowException outside that range.
        ''' </summary>
        Dim mSequenceCapability As Byte
    End Structure
    Public Structure s_TransportLayers
        Dim PhysicalLayer As s_PhysicalLayer
    End Structure
    ''' <summary>
    ''' Shared by Config1, Config2 and Config3 of s_Test.
    ''' </summary>
    Public Structure s_Test_Config123
        Dim index As UInt16
        Dim testValue As String
    End Structure
    Public Structure s_EventTrigger
        Dim appearValue As Byte
        Dim disappearValue As Byte
    End Structure
    ''' <summary>
    ''' EventTrigger grows one entry per EventTrigger child of Config7. Its appear and disappear
    ''' values are converted to Byte.
    ''' </summary>
    Public Structure s_Test_Config7
        Dim index As UInt16
        Dim EventTrigger() As s_EventTrigger
    End Structure
    Public Structure s_Test
        Dim Config1 As s_Test_Config123
        Dim Config2 As s_Test_Config123
        Dim Config3 As s_Test_Config123
        Dim Config7 As s_Test_Config7
    End Structure
    ''' <summary>
    ''' iolinkRevision comes from the attribute of the profile itself and can differ from
    ''' IOLCommNetProfile.IOLRevision. ReadIODD takes that second value from the root namespace and
    ''' uses it for every version-dependent branch.
    ''' </summary>
    Public Structure s_CommNetworkProfile
        Dim xsitype As String
        Dim iolinkRevision As eIOLRevision
        Dim TransportLayers As s_TransportLayers
        Dim Test As s_Test
    End Structure
    ''' <summary>
    ''' LastWriteTime is set only by AddToAssociatedFiles, and only for a file it finds under
    ''' vPathToDevices. The first entry, the IODD itself, is marked NoError without a time.
    ''' </summary>
    Public Structure s_AssociatedFiles
        Dim Name As String
        Dim LastWriteTime As DateTime
        Dim errorcode As clsErr.Code
    End Structure

    Public xmlNameSpaces() As String
    ''' <summary>
    ''' xmlnsxsi and xsischemaLocation are filled only when ReadIODD runs with all True. xmlns is
    ''' read on every call, because it decides the revision.
    ''' </summary>
    Public xmlnsxsi As String
    Public xmlns As String
    Public xsischemaLocation As String

    'Element: IODevice
    Public encoding As String
    Public DocumentInfo As s_DocumentInfo
    Public ProfileHeader As s_ProfileHeader
    Public ProfileBody As s_ProfileBody
    Public CommNetworkProfile As s_CommNetworkProfile
    ''' <summary>
    ''' Language(0) holds the primary language of the IODD. Slots 1 onward hold the other Language
    ''' elements in document order. ReadExternalTextDocument appends further slots after these.
    ''' </summary>
    Public ExternalTextCollection As clsXML.s_ExternalTextCollection
    ''' <summary>
    ''' crc is read on every call. The checker name and version are read only with all True.
    ''' </summary>
    Public Stamp As s_Stamp


#End Region

#Region "Funktionen IODD"
    ''' <summary>
    ''' Exact, case-sensitive text match. Any other value, including an absent attribute, gives
    ''' none.
    ''' </summary>
    Public Function GetEncoding(ByRef sIODD As String, _
       ByVal Path As String, ByVal Attr As String) As eEncoding
        Dim sEnc As String = xLib.XmlGetValue(sIODD, Path, Attr)
        Select Case sEnc
            Case "UTF-8" : Return eEncoding.UTF8
            Case "US-ASCII" : Return eEncoding.USASCII
            Case Else : Return eEncoding.none
        End Select
    End Function
    ''' <summary>
    ''' An empty attribute gives none. A non-empty text that names no member makes Enum.Parse throw
    ''' ArgumentException. No code in this class catches it, so the exception leaves ReadIODD.
    ''' </summary>
    Public Function GetDataTypeT(ByRef sIODD As String, _
        ByVal Path As String, ByVal Attr As String) As eDataTypeT
        Dim DataTypeT As eDataTypeT = 0
        If xLib.XmlGetValue(sIODD, Path, Attr) <> "" Then
            DataTypeT = [Enum].Parse(GetType(eDataTypeT), _
                xLib.XmlGetValue(sIODD, Path, Attr))
        End If
        Return DataTypeT
    End Function
    ''' <summary>
    ''' Same rules as GetDataTypeT: an empty text gives none (0), and anything else goes through
    ''' Enum.Parse by case-sensitive name. A text such as "RW" therefore throws.
    ''' </summary>
    Public Function GetAccessRights(ByRef sIODD As String, _
        ByVal Path As String, ByVal Attr As String) As eAccessRights
        Dim AccessRights As eAccessRights = 0
        If xLib.XmlGetValue(sIODD, Path, Attr) <> "" Then
            AccessRights = [Enum].Parse(GetType(eAccessRights), _
                xLib.XmlGetValue(sIODD, Path, Attr))
        End If
        Return AccessRights
    End Function
    ''' <summary>
    ''' Reads the color attribute of the wire element at Path. An empty attribute gives none.
    ''' </summary>
    Public Function GetWireColor(ByRef sIODD As String, _
        ByVal Path As String) As eWireColor
        Dim WireColor As eWireColor = 0
        If xLib.XmlGetValue(sIODD, Path, "color") <> "" Then
            WireColor = [Enum].Parse(GetType(eWireColor), _
                xLib.XmlGetValue(sIODD, Path, "color"))
        End If
        Return WireColor
    End Function
    ''' <summary>
    ''' Maps the function attribute text through the Select below. An empty or unknown text gives
    ''' notDefined, so an absent wire element reads as notDefined.
    ''' </summary>
    Public Function GetWireFunction(ByRef sIODD As String, _
        ByVal Path As String) As eWireFunction

        'eWireFunction{NC,L+,L-,P24,N24,Other,C/Q} 

        Dim aFunc As String = xLib.XmlGetValue(sIODD, Path, "function")
        Select Case aFunc
            Case "NC" : Return eWireFunction.NC
            Case "L+" : Return eWireFunction.Lplus
            Case "L-" : Return eWireFunction.Lminus
            Case "P24" : Return eWireFunction.P24
            Case "N24" : Return eWireFunction.N24
            Case "Other" : Return eWireFunction.Other
            Case "C/Q" : Return eWireFunction.CQ

            Case Else : Return eWireFunction.notDefined
        End Select
    End Function
    ''' <summary>
    ''' An unknown or absent xsi:type gives none.
    ''' </summary>
    Public Function GetConnectionTypeT(ByRef sIODD As String, _
        ByVal Path As String) As eConnectionTypeT
        Dim xsitype As String = xLib.XmlGetValue(sIODD, Path, "xsi:type")
        Select Case xsitype
            Case "M5ConnectionT" : Return eConnectionTypeT.M5ConnectionT
            Case "M8ConnectionT" : Return eConnectionTypeT.M8ConnectionT
            Case "M12-4ConnectionT" : Return eConnectionTypeT.M12_4ConnectionT
            Case "M12-5ConnectionT" : Return eConnectionTypeT.M12_5ConnectionT

            Case "OtherConnectionT" : Return eConnectionTypeT.OtherConnectionT
            Case "CableConnectionT" : Return eConnectionTypeT.CableConnectionT
            Case Else : Return eConnectionTypeT.none
        End Select
    End Function
#End Region
    ''' <summary>
    ''' Runs once per Variable in document order and keeps its state in VSCNP between calls. A
    ''' variable with index 16000 and defaultValue "CommNetProfile" sets the flag. A later variable
    ''' with index 16001 then chooses the profile by its defaultValue. If 16001 comes before 16000
    ''' in the file, the flag is still False and nothing changes. Each swap also needs a non-zero
    ''' And of Custom.AddIn.C8 with the matching feature constant; otherwise IOLCommNetProfile stays
    ''' as it is.
    ''' </summary>
    Private Sub CheckVendorSpecificCommunicationProfile(ByVal index As Integer, ByVal defaultValue As String, _
        ByRef VSCNP As Boolean)
        If index = 16000 AndAlso defaultValue = "CommNetProfile" Then VSCNP = True
        If index = 16001 And VSCNP = True Then
            Select Case defaultValue
                Case "IO-Link wireless"
                    ' The With initializer reads IOLRevision from the current object before the
                    ' field is replaced, so the new object keeps the revision that was taken from
                    ' the namespace.
                    If (Custom.AddIn.C8 And Custom.AddIn.CustomFeatureWireless) > 0 Then IOLCommNetProfile = New clsIOLCommNetProfile(eIOLCommNetProfile.IOLinkWireless, "") With {.IOLRevision = IOLCommNetProfile.IOLRevision}
                Case "IO-Link function block"
                    If (Custom.AddIn.C8 And Custom.AddIn.CustomFunctionBlock) > 0 Then IOLCommNetProfile = New clsIOLCommNetProfile(eIOLCommNetProfile.IOFunctionBlock, "") With {.IOLRevision = IOLCommNetProfile.IOLRevision}
                ' Any other defaultValue text is passed as the second constructor argument of the
                ' TechnologyInterfaces profile.
                Case Else
                    'TechnologyInterfaces
                    If (Custom.AddIn.C8 And Custom.AddIn.CustomTechnologyInterfaces) > 0 Then IOLCommNetProfile = New clsIOLCommNetProfile(eIOLCommNetProfile.TechnologyInterfaces, defaultValue) With {.IOLRevision = IOLCommNetProfile.IOLRevision}
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Returns FileNotFound, CRCError, XMLContentError or UnknownIOLinkRevision from the early
    ''' checks, and NoError after the whole read. With all False only a subset is read: the
    ''' namespace, releaseDate, vendor and device identity, variants with their images,
    ''' profileCharacteristic, the vendor-specific profile scan of the variables, the network
    ''' profile, the texts and the stamp crc.
    ''' </summary>
    Public Function ReadIODD(ByVal IODDFileName As String, ByVal all As Boolean) As clsErr.Code

        If Not My.Computer.FileSystem.FileExists(IODDFileName) Then
            Return clsErr.Code.FileNotFound
        End If

        Dim aIODD As Byte()
        aIODD = My.Computer.FileSystem.ReadAllBytes(IODDFileName)

        Dim CRCIODD As UInt32 = 0
        ' The CRC is checked on the raw bytes before decoding. Any result other than NoError is
        ' reported as CRCError.
        If Checker.CheckCRC(aIODD, CRCIODD) <> clsErr.Code.NoError Then
            Return clsErr.Code.CRCError
        End If
        Dim iCuPara As Integer
        Dim iCuSp As Integer
        Dim iAnz As Integer
        Dim EinlesenOK As Boolean

        Dim encoder As New UTF8Encoding
        Dim sXMLIODD As String = encoder.GetString(aIODD)

        ' Text of fewer than three characters is rejected. This also guarantees at least three
        ' bytes, because each decoded character takes at least one byte, so the BOM test below can
        ' index bytes 0 to 2.
        If sXMLIODD.Length < 3 Then
            Return clsErr.Code.XMLContentError
        End If
        'BOM
        If aIODD(0) = &HEF And aIODD(1) = &HBB And aIODD(2) = &HBF Then
            ' UTF8Encoding.GetString keeps a leading BOM as the character U+FEFF. Mid from
            ' position 2 drops that first character.
            sXMLIODD = Mid(sXMLIODD, 2)
        End If

        Dim sPath, sTemp As String

        ' ReDim without Preserve discards the list from any earlier call, so the list describes
        ' only this file.
        ReDim AssociatedFiles(0)

        AssociatedFiles(0).Name = GetFile(IODDFileName)
        AssociatedFiles(0).errorcode = clsErr.Code.NoError

        Dim iPara, iSp, i, iIdx As Integer

        ' xLib paths are backslash-separated element names from the root. The loops below address
        ' the n-th repeated element as Name(n), counting from 0.
        sPath = "IODevice"
        If all Then xmlnsxsi = xLib.XmlGetValue(sXMLIODD, sPath, "xmlns:xsi")
        xmlns = xLib.XmlGetValue(sXMLIODD, sPath, "xmlns")
        ' Both sides are lowercased, so letter case in the namespace does not matter. The first
        ' namespace sets V10 and the second sets V11. Any other namespace returns
        ' UnknownIOLinkRevision at once, after xmlns, and xmlnsxsi when all is True, have already
        ' been overwritten.
        Select Case LCase(xmlns)

            Case LCase("http://www.io-link.com/IODD/2009/11")
                IOLCommNetProfile.IOLRevision = eIOLRevision.V10

            Case LCase("http://www.io-link.com/IODD/2010/10")
                IOLCommNetProfile.IOLRevision = eIOLRevision.V11

            Case Else
                Return clsErr.Code.UnknownIOLinkRevision
        End Select
        If all Then xsischemaLocation = xLib.XmlGetValue(sXMLIODD, sPath, "xsi:schemaLocation")

        sPath = "IODevice\DocumentInfo"
        DocumentInfo.releaseDate = xLib.XmlGetValue(sXMLIODD, sPath, "releaseDate")
        If all Then
            DocumentInfo.version = xLib.XmlGetValue(sXMLIODD, sPath, "version")
            DocumentInfo.copyright = xLib.XmlGetValue(sXMLIODD, sPath, "copyright")
        End If

        If all Then
            sPath = "IODevice\ProfileHeader"
            ProfileHeader.ProfileIdentification = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileIdentification", "")
            ProfileHeader.ProfileRevision = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileRevision", "")
            ProfileHeader.ProfileName = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileName", "")
            ProfileHeader.ProfileSource = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileSource", "")
            ProfileHeader.ProfileClassID = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileClassID", "")

            sPath = "IODevice\ProfileHeader\ISO15745Reference"
            ' Val converts the leading numeric part of the text and gives 0 for an empty or
            ' non-numeric one. For example, "2" becomes 2.
            ProfileHeader.ISO15745Reference.ISO15745Part = _
                Val(xLib.XmlGetValue(sXMLIODD, sPath & "\ISO15745Part", ""))
            ProfileHeader.ISO15745Reference.ISO15745Edition = _
                Val(xLib.XmlGetValue(sXMLIODD, sPath & "\ISO15745Edition", ""))
            ProfileHeader.ISO15745Reference.ProfileTechnology = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ProfileTechnology", "")
        End If

        sPath = "IODevice\ProfileBody\DeviceIdentity"
        ' vendorId and deviceId are read as numbers with Val, so "310" gives 310; vendorName stays
        ' text.
        ProfileBody.DeviceIdentity.vendorId = _
            Val(xLib.XmlGetValue(sXMLIODD, sPath, "vendorId"))

        ProfileBody.DeviceIdentity.vendorName = _
            xLib.XmlGetValue(sXMLIODD, sPath, "vendorName")
        ProfileBody.DeviceIdentity.deviceId = _
            Val(xLib.XmlGetValue(sXMLIODD, sPath, "deviceId"))

        If all Then
            ProfileBody.DeviceIdentity.VendorText.textId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\VendorText", "textId")
            ProfileBody.DeviceIdentity.VendorUrl.textId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\VendorUrl", "textId")
        End If

        ' XMLTrim is applied to the file name before it is stored and added to the associated
        ' files. AddToAssociatedFiles compares the 0 passed as errorcode with clsErr.Code.NoError.
        ProfileBody.DeviceIdentity.VendorLogo = _
            xLib.XMLTrim(xLib.XmlGetValue(sXMLIODD, sPath & "\VendorLogo", "name"))
        AddToAssociatedFiles(Me.ProfileBody.DeviceIdentity.VendorLogo, AssociatedFiles, 0)

        If all Then
            ' The logo image is loaded only with all True, from the folder of the IODD as given by
            ' GetPathWithSlash. AddToAssociatedFiles checks existence under vPathToDevices
            ' instead.
            ProfileBody.DeviceIdentity.VendorLogoImg = LoadImage( _
                GetPathWithSlash(IODDFileName) & ProfileBody.DeviceIdentity.VendorLogo)
        End If

        ProfileBody.DeviceIdentity.DeviceFamily.textId = _
            xLib.XmlGetValue(sXMLIODD, sPath & "\DeviceFamily", "textId")
        ProfileBody.DeviceIdentity.DeviceName.textId = _
            xLib.XmlGetValue(sXMLIODD, sPath & "\DeviceName", "textId")

        'DeviceVariantCollection
        sPath = "IODevice\ProfileBody\DeviceIdentity\DeviceVariantCollection\DeviceVariant"
        ' Variant loop: the elements are counted first, then the array grows by one per element
        ' and each element is read by its indexed path.
        iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
        For i = 0 To iAnz - 1
            ReDim Preserve ProfileBody.DeviceIdentity.DeviceVariantCollection(i)
            sPath = "IODevice\ProfileBody\DeviceIdentity\DeviceVariantCollection" & _
                "\DeviceVariant(" & i & ")"
            If all Then
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).productId = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "productId")
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).hardwareRevision = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "hardwareRevision")
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).firmwareRevision = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "firmwareRevision")
            End If

            ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceSymbol = _
                xLib.XMLTrim(xLib.XmlGetValue(sXMLIODD, sPath, "deviceSymbol"))
            ' Symbol and icon names and images are read on every call, unlike the vendor logo
            ' image.
            AddToAssociatedFiles(Me.ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceSymbol, AssociatedFiles, 0)
            ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceSymbolImg = LoadImage( _
                GetPathWithSlash(IODDFileName) & ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceSymbol)

            ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceIcon = _
                xLib.XMLTrim(xLib.XmlGetValue(sXMLIODD, sPath, "deviceIcon"))
            AddToAssociatedFiles(Me.ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceIcon, AssociatedFiles, 0)
            ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceIconImg = LoadImage( _
                GetPathWithSlash(IODDFileName) & ProfileBody.DeviceIdentity.DeviceVariantCollection(i).deviceIcon)

            ' Revision V10 names the variant texts ProductName and ProductText; later revisions
            ' use Name and Description. Both end up in the Name and Description fields.
            If IOLCommNetProfile.IOLRevision = eIOLRevision.V10 Then
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).Name.textId = _
                    xLib.XmlGetValue(sXMLIODD, sPath & "\ProductName", "textId")
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).Description.textId = _
                    xLib.XmlGetValue(sXMLIODD, sPath & "\ProductText", "textId")
            Else
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).Name.textId = _
                    xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")
                ProfileBody.DeviceIdentity.DeviceVariantCollection(i).Description.textId = _
                    xLib.XmlGetValue(sXMLIODD, sPath & "\Description", "textId")
            End If
        Next

        'IODevice profile
        sPath = "IODevice\ProfileBody\DeviceFunction\Features"
        ProfileBody.DeviceFunction.Features.profileCharacteristic = _
            xLib.XmlGetValue(sXMLIODD, sPath, "profileCharacteristic")
        ' InStr tests for a substring, so any text containing "32800" matches, including "328000".
        ' With the feature bit set, the profile becomes IOFunctionBlockSafety with the current
        ' revision. The vendor-specific scan of the variables further down can replace this object
        ' again.
        If InStr(ProfileBody.DeviceFunction.Features.profileCharacteristic, "32800") > 0 Then
            If (Custom.AddIn.C8 And Custom.AddIn.CustomFeatureSafety) > 0 Then
                IOLCommNetProfile = New clsIOLCommNetProfile(eIOLCommNetProfile.IOFunctionBlockSafety, "") With {.IOLRevision = IOLCommNetProfile.IOLRevision}
            End If
        End If
        If all Then
            sPath = "IODevice\ProfileBody\DeviceFunction\Features"
            ProfileBody.DeviceFunction.Features.blockParameter = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "blockParameter"), False)
            ProfileBody.DeviceFunction.Features.dataStorage = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "dataStorage"), False)

            sPath = "IODevice\ProfileBody\DeviceFunction\Features\SupportedAccessLocks"
            ProfileBody.DeviceFunction.Features.SupportedAccessLocks.dataStorage = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "dataStorage"), False)
            ProfileBody.DeviceFunction.Features.SupportedAccessLocks.localParameterization = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "localParameterization"), False)
            ProfileBody.DeviceFunction.Features.SupportedAccessLocks.localUserInterface = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "localUserInterface"), False)
            ProfileBody.DeviceFunction.Features.SupportedAccessLocks.parameter = _
                xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "parameter"), False)

            'DatatypeCollection
            sPath = "IODevice\ProfileBody\DeviceFunction\DatatypeCollection\Datatype"
            ' Each Datatype element of the collection is filled by ReadIODDDatatype at its indexed
            ' path.
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iCuPara = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.DatatypeCollection(iCuPara)
                sPath = "IODevice\ProfileBody\DeviceFunction\DatatypeCollection\Datatype(" & _
                    iCuPara & ")"
                EinlesenOK = ReadIODDDatatype(sXMLIODD, sPath, ProfileBody.DeviceFunction.DatatypeCollection(iCuPara))
            Next

            'VariableCollection
            'StdVariableRef
            sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection\StdVariableRef"
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iCuSp = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(iCuSp)
                sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection" & _
                    "\StdVariableRef(" & iCuSp & ")"
                ' With on an array element of a structure type binds to that element in place. The
                ' assignments below therefore change the array itself, not a copy.
                With ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(iCuSp)
                    .id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                    .defaultValue = xLib.XmlGetValue(sXMLIODD, sPath, "defaultValue")
                    .fixedLengthRestriction = xLib.XmlGetValue(sXMLIODD, sPath, "fixedLengthRestriction")
                    .excludedFromDataStorage = xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "excludedFromDataStorage"), False)
                    ' Each helper appends its own child element name to sPath, such as
                    ' "\StdSingleValueRef", and fills the array passed ByRef.
                    EinlesenOK = ReadIODDStdSingleValueRefs(sXMLIODD, sPath, .StdSingleValueRef)
                    EinlesenOK = ReadIODDStdValueRangeRefs(sXMLIODD, sPath, .StdValueRangeRef)
                    EinlesenOK = ReadIODDSingleValues(sXMLIODD, sPath, .SingleValue)
                    EinlesenOK = ReadIODDValueRanges(sXMLIODD, sPath, .ValueRange)
                    EinlesenOK = ReadIODDStdRecordItemRefs(sXMLIODD, sPath, .StdRecordItemRef)
                End With
            Next

            ' The element name depends on the namespace revision; both names are stored in
            ' DirectParameterOverlay.
            If IOLCommNetProfile.IOLRevision = eIOLRevision.V10 Then
                sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection" & _
                    "\StdDirectParameterRef"
            Else
                sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection" & _
                    "\DirectParameterOverlay"
            End If

            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            ' Exactly one element is needed. With 0 elements, or more than one, the overlay is
            ' reset to Nothing below.
            If iAnz = 1 Then
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.index = 1
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.mandatory = False

                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.id = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "id")
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.defaultValue = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "defaultValue")
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.accessRights = _
                    GetAccessRights(sXMLIODD, sPath, "accessRights")
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.dynamic = _
                    xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "dynamic"), False)
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.excludedFromDataStorage = _
                    xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "excludedFromDataStorage"), False)
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.modifiesOtherVariables = _
                    xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "modifiesOtherVariables"), False)
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.Name.textId = _
                    xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")

                ' The path of the Datatype child is passed whole, and ReadIODDDatatypeRef adds
                ' "\DatatypeRef" itself. The singular ReadIODDRecordItemInfo receives the full
                ' element path because it only appends "(n)".
                EinlesenOK = ReadIODDDatatype(sXMLIODD, sPath & "\Datatype", ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.Datatype)
                EinlesenOK = ReadIODDDatatypeRef(sXMLIODD, sPath, ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.DatatypeRef)
                EinlesenOK = ReadIODDRecordItemInfo(sXMLIODD, sPath & "\RecordItemInfo", ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.RecordItemInfo)
            Else
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay = Nothing
            End If
        End If



        'Variable
        Dim iCuS As Integer = 0
        Dim iAnz0 As Integer = 0
        Dim VSCNP As Boolean
        ' Both branches scan every Variable in order through
        ' CheckVendorSpecificCommunicationProfile, with VSCNP starting False. Only the all branch
        ' stores the variables; the other branch reads just index and defaultValue.
        If all Then
            VSCNP = False
            sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection\Variable"
            iAnz0 = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iPara = 0 To iAnz0 - 1
                ReDim Preserve ProfileBody.DeviceFunction.VariableCollection.Variable(iPara)
                sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection" & _
                    "\Variable(" & iPara & ")"
                With ProfileBody.DeviceFunction.VariableCollection.Variable(iPara)
                    .id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                    ' index is converted from Val to UShort. A text above 65535 or below 0 throws
                    ' OverflowException on conversion.
                    .index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                    .accessRights = GetAccessRights(sXMLIODD, sPath, "accessRights")
                    .defaultValue = xLib.XmlGetValue(sXMLIODD, sPath, "defaultValue")
                    .dynamic = xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "dynamic"), False)
                    .excludedFromDataStorage = _
                        xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "excludedFromDataStorage"), False)
                    .modifiesOtherVariables = _
                        xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "modifiesOtherVariables"), False)
                    EinlesenOK = ReadIODDDatatype(sXMLIODD, sPath & "\Datatype", .Datatype)
                    EinlesenOK = ReadIODDDatatypeRef(sXMLIODD, sPath, .DatatypeRef)
                    EinlesenOK = ReadIODDRecordItemInfos(sXMLIODD, sPath, .RecordItemInfo)

                    .Name.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")
                    .Description.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Description", "textId")
                    ' Called after index and defaultValue are stored, because the profile is
                    ' decided from those two values.
                    CheckVendorSpecificCommunicationProfile(.index, .defaultValue, VSCNP)
                End With
            Next
        Else
            ' The UInt16 local widens to the Integer parameter of
            ' CheckVendorSpecificCommunicationProfile.
            Dim index As UInt16
            Dim defaultValue As String
            VSCNP = False
            sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection\Variable"
            iAnz0 = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iPara = 0 To iAnz0 - 1
                sPath = "IODevice\ProfileBody\DeviceFunction\VariableCollection" & _
                    "\Variable(" & iPara & ")"
                index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                defaultValue = xLib.XmlGetValue(sXMLIODD, sPath, "defaultValue")
                CheckVendorSpecificCommunicationProfile(index, defaultValue, VSCNP)
            Next
        End If

        If all Then
            'ErrorTypeCollection
            sPath = "IODevice\ProfileBody\DeviceFunction\ErrorTypeCollection\ErrorType"
            ' ErrorType elements carry their own texts, while StdErrorTypeRef below holds only an
            ' additionalCode.
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iSp = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.ErrorTypeCollection.ErrorType(iSp)
                sPath = "IODevice\ProfileBody\DeviceFunction\ErrorTypeCollection" & _
                    "\ErrorType(" & iSp & ")"
                With ProfileBody.DeviceFunction.ErrorTypeCollection.ErrorType(iSp)
                    ' additionalCode is converted from Val to UInteger.
                    .additionalCode = Val(xLib.XmlGetValue(sXMLIODD, sPath, "additionalCode"))
                    .Name.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")
                    .Description.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Description", "textId")
                End With
            Next

            'Angepasst an ISO15745
            sPath = "IODevice\ProfileBody\DeviceFunction\ErrorTypeCollection\StdErrorTypeRef"
            ' Standard error references are counted and read like the ErrorType elements, but keep
            ' only their additionalCode.
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iPara = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.ErrorTypeCollection.StdErrorTypeRef(iPara)
                sPath = "IODevice\ProfileBody\DeviceFunction\ErrorTypeCollection" & _
                    "\StdErrorTypeRef(" & iPara & ")"
                With ProfileBody.DeviceFunction.ErrorTypeCollection.StdErrorTypeRef(iPara)
                    .additionalCode = Val(xLib.XmlGetValue(sXMLIODD, sPath, "additionalCode"))
                End With
            Next

            'EventCollection
            sPath = "IODevice\ProfileBody\DeviceFunction\EventCollection\Event"
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iPara = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.EventCollection._Event(iPara)
                sPath = "IODevice\ProfileBody\DeviceFunction\EventCollection" & _
                    "\Event(" & iPara & ")"
                With ProfileBody.DeviceFunction.EventCollection._Event(iPara)
                    ' code is read with Val into UInt32; type and mode stay text.
                    .code = Val(xLib.XmlGetValue(sXMLIODD, sPath, "code"))
                    .type = xLib.XmlGetValue(sXMLIODD, sPath, "type")
                    .mode = xLib.XmlGetValue(sXMLIODD, sPath, "mode")
                    .Name.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")
                    .Description.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Description", "textId")

                    ' The same VariableRef elements are read twice. They go into VariableRef, and
                    ' they are also merged with RecordItemRef and MenuRef into UIRef with their
                    ' positions. The path contains "Event(n)", which the UIRef helpers parse to
                    ' build their XPath.
                    EinlesenOK = ReadIODDVariableRefs(sXMLIODD, sPath, .VariableRef)
                    EinlesenOK = ReadIODDUIRefs(sXMLIODD, sPath, .UIRef)
                End With
            Next
            'Angepasst an ISO15745
            sPath = "IODevice\ProfileBody\DeviceFunction\EventCollection\StdEventRef"
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iPara = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.EventCollection.StdEventRef(iPara)
                sPath = "IODevice\ProfileBody\DeviceFunction\EventCollection" & _
                    "\StdEventRef(" & iPara & ")"
                With ProfileBody.DeviceFunction.EventCollection.StdEventRef(iPara)
                    .code = Val(xLib.XmlGetValue(sXMLIODD, sPath, "code"))
                End With
            Next

            'ProcessDataCollection
            sPath = "IODevice\ProfileBody\DeviceFunction\ProcessDataCollection\ProcessData"
            ' Process data is read after the variables. ReadIODDCondition marks conditions on
            ' those variables, and the safety branch reads the record item infos of one of them.
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            Dim iLIn As Integer = 0, iLOut As Integer = 0

            For iSp = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.ProcessDataCollection(iSp)
                sPath = "IODevice\ProfileBody\DeviceFunction\ProcessDataCollection" & _
                    "\ProcessData(" & iSp & ")"
                With ProfileBody.DeviceFunction.ProcessDataCollection(iSp)
                    .id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                    EinlesenOK = ReadIODDCondition(sXMLIODD, sPath, .Condition)
                    'Längen der safe Bytes
                    iLIn = 0 : iLOut = 0
                    ' iLIn and iLOut are reset above for each ProcessData. Without the safety
                    ' profile both stay 0, so ReadIODDProcessDataIO marks nothing.
                    If IOLCommNetProfile.CommNetProfile = eIOLCommNetProfile.IOFunctionBlockSafety Then
                        ' Searches the variables for index 16899. The defaultValue of its
                        ' RecordItemInfo(0) gives the input safe byte count and that of
                        ' RecordItemInfo(1) gives the output count; "2" and "4" give iLIn 2 and
                        ' iLOut 4. If several variables match, the last one wins. The matching
                        ' variable needs at least two record item infos.
                        For iCuS = 0 To ProfileBody.DeviceFunction.VariableCollection.Variable.Length - 1
                            If ProfileBody.DeviceFunction.VariableCollection.Variable(iCuS).index = 16899 Then
                                iLIn = Val(ProfileBody.DeviceFunction.VariableCollection.Variable(iCuS).RecordItemInfo(0).defaultValue)
                                iLOut = Val(ProfileBody.DeviceFunction.VariableCollection.Variable(iCuS).RecordItemInfo(1).defaultValue)
                            End If
                        Next
                    End If
                    ' In and out are read with the same helper, each with its own safe byte count.
                    EinlesenOK = ReadIODDProcessDataIO(sXMLIODD, sPath & "\ProcessDataIn", .ProcessDataIn, iLIn)
                    EinlesenOK = ReadIODDProcessDataIO(sXMLIODD, sPath & "\ProcessDataOut", .ProcessDataOut, iLOut)
                End With
            Next

            'UserInterface
            sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface" & _
                "\ProcessDataRefCollection\ProcessDataRef"
            ' Each ProcessDataRef holds display hints for a process data id, plus optional
            ' per-subindex hints.
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iSp = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.UserInterface.ProcessDataRefCollection(iSp)
                sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface" & _
                   "\ProcessDataRefCollection\ProcessDataRef(" & iSp & ")"
                With ProfileBody.DeviceFunction.UserInterface.ProcessDataRefCollection(iSp)
                    .processDataId = xLib.XmlGetValue(sXMLIODD, sPath, "processDataId")


                    sTemp = sPath & "\ProcessDataInfo"
                    .ProcessDataInfo.displayFormat = xLib.XmlGetValue(sXMLIODD, sTemp, "displayFormat")

                    .ProcessDataInfo.gradient = xLib.XmlGetValue(sXMLIODD, sTemp, "gradient")
                    .ProcessDataInfo.offset = xLib.XmlGetValue(sXMLIODD, sTemp, "offset")
                    .ProcessDataInfo.unitCode = xLib.XmlGetValue(sXMLIODD, sTemp, "unitCode")


                    ' ReDim to the count minus one gives an empty array of length 0 when there are
                    ' no ProcessDataRecordItemInfo elements. It also replaces any earlier content.
                    iAnz0 = xLib.XmlGetNumberOfElements(sXMLIODD, sPath & "\ProcessDataRecordItemInfo")
                    ReDim .ProcessDataRecordItemInfo(iAnz0 - 1)
                    For iIdx = 0 To iAnz0 - 1
                        sTemp = sPath & "\ProcessDataRecordItemInfo(" & iIdx & ")"
                        .ProcessDataRecordItemInfo(iIdx).displayFormat = _
                            xLib.XmlGetValue(sXMLIODD, sTemp, "displayFormat")
                        .ProcessDataRecordItemInfo(iIdx).gradient = _
                            xLib.XmlGetValue(sXMLIODD, sTemp, "gradient")
                        .ProcessDataRecordItemInfo(iIdx).offset = _
                            xLib.XmlGetValue(sXMLIODD, sTemp, "offset")
                        .ProcessDataRecordItemInfo(iIdx).unitCode = _
                            xLib.XmlGetValue(sXMLIODD, sTemp, "unitCode")
                        ' subindex is kept as text here, unlike the Byte subindex in the other
                        ' structures.
                        .ProcessDataRecordItemInfo(iIdx).subindex = _
                            xLib.XmlGetValue(sXMLIODD, sTemp, "subindex")

                    Next
                End With
            Next

            ' Each Menu is read by four helpers. The path contains "MenuCollection" and "Menu(n)",
            ' which the UIRef helpers use to tell menus from events and to build the one-based
            ' XPath index.
            sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface\MenuCollection\Menu"
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For i = 0 To iAnz - 1
                ReDim Preserve ProfileBody.DeviceFunction.UserInterface.MenuCollection(i)
                sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface\" & _
                        "MenuCollection\Menu(" & i & ")"
                With ProfileBody.DeviceFunction.UserInterface.MenuCollection(i)
                    .id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                    .Name.textId = xLib.XmlGetValue(sXMLIODD, sPath & "\Name", "textId")

                    EinlesenOK = ReadIODDVariableRefs(sXMLIODD, sPath, .VariableRef)
                    EinlesenOK = ReadIODDMenuRefs(sXMLIODD, sPath, .MenuRef)
                    EinlesenOK = ReadIODDRecordItemRefs(sXMLIODD, sPath, .RecordItemRef)
                    ' Reads VariableRef, RecordItemRef and MenuRef again into one list, sorted by
                    ' position in the XML text.
                    EinlesenOK = ReadIODDUIRefs(sXMLIODD, sPath, .UIRef)
                End With
            Next

            'UI - Main Menu
            sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface\" & _
                "ObserverRoleMenuSet"
            ' Each role menu set stores only the menuId of its identification, observation,
            ' parameter and diagnosis menus. The three sets are read in the same way.
            ProfileBody.DeviceFunction.UserInterface.ObserverRoleMenuSet.identificationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\IdentificationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.ObserverRoleMenuSet.observationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ObservationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.ObserverRoleMenuSet.parameterMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ParameterMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.ObserverRoleMenuSet.diagnosisMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\DiagnosisMenu", "menuId")

            sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface\" & _
                "MaintenanceRoleMenuSet"
            ProfileBody.DeviceFunction.UserInterface.MaintenanceRoleMenuSet.identificationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\IdentificationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.MaintenanceRoleMenuSet.observationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ObservationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.MaintenanceRoleMenuSet.parameterMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ParameterMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.MaintenanceRoleMenuSet.diagnosisMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\DiagnosisMenu", "menuId")

            sPath = "IODevice\ProfileBody\DeviceFunction\UserInterface\" & _
                "SpecialistRoleMenuSet"
            ProfileBody.DeviceFunction.UserInterface.SpecialistRoleMenuSet.identificationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\IdentificationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.SpecialistRoleMenuSet.observationMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ObservationMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.SpecialistRoleMenuSet.parameterMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\ParameterMenu", "menuId")
            ProfileBody.DeviceFunction.UserInterface.SpecialistRoleMenuSet.diagnosisMenuId = _
                xLib.XmlGetValue(sXMLIODD, sPath & "\DiagnosisMenu", "menuId")
        End If

        'CommNetworkProfile
        sPath = "IODevice\CommNetworkProfile"
        ' Only three xsi:type values are handled. Any other value leaves the remaining fields of
        ' CommNetworkProfile as they were.
        CommNetworkProfile.xsitype = xLib.XmlGetValue(sXMLIODD, sPath, "xsi:type")
        Select Case CommNetworkProfile.xsitype
            Case "IOLinkCommNetworkProfileT"
                ' An unknown or absent iolinkRevision defaults to V11.
                sTemp = xLib.XmlGetValue(sXMLIODD, sPath, "iolinkRevision")

                Select Case sTemp
                    Case "V1.0" : CommNetworkProfile.iolinkRevision = eIOLRevision.V10
                    Case "V1.1" : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                    Case Else : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                End Select

                'TransportLayers
                'PhysicalLayer
                sPath = "IODevice\CommNetworkProfile\TransportLayers\PhysicalLayer"
                CommNetworkProfile.TransportLayers.PhysicalLayer.physics = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "physics")
                'anpassung für IOLink V1.1
                If IOLCommNetProfile.IOLRevision = eIOLRevision.V10 Then
                    ' This branch follows the namespace revision, not the iolinkRevision attribute
                    ' just read. V10 reads baudrate; other revisions read bitrate into the same
                    ' field.
                    CommNetworkProfile.TransportLayers.PhysicalLayer.baudrate = _
                        xLib.XmlGetValue(sXMLIODD, sPath, "baudrate")
                Else
                    CommNetworkProfile.TransportLayers.PhysicalLayer.baudrate = _
                        xLib.XmlGetValue(sXMLIODD, sPath, "bitrate")
                End If
                ' sioSupported below passes True as the second argument of StrToBool, while most
                ' other flags in this class pass False.
                CommNetworkProfile.TransportLayers.PhysicalLayer.minCycleTime = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "minCycleTime")
                'anpassung für IOLink V1.1
                CommNetworkProfile.TransportLayers.PhysicalLayer.sioSupported = _
                    xLib.StrToBool(xLib.XmlGetValue(sXMLIODD, sPath, "sioSupported"), True)
                CommNetworkProfile.TransportLayers.PhysicalLayer.mSequenceCapability = _
                    Val(xLib.XmlGetValue(sXMLIODD, sPath, "mSequenceCapability"))

                'PhysicalLayer - Connection
                sPath = "IODevice\CommNetworkProfile\TransportLayers\PhysicalLayer" & _
                    "\Connection"
                ' Each Connection element adds one entry with its product references, description,
                ' type, optional symbol image and nine wires.
                iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
                For iCuPara = 0 To iAnz - 1
                    ReDim Preserve CommNetworkProfile.TransportLayers.PhysicalLayer. _
                        Connection(iCuPara)
                    sPath = "IODevice\CommNetworkProfile\TransportLayers" & _
                        "\PhysicalLayer\Connection(" & iCuPara & ")"
                    Dim Anz, k As Integer
                    Dim sPath0 As String
                    'ProductRefs
                    sPath0 = "IODevice\CommNetworkProfile\TransportLayers" & _
                        "\PhysicalLayer\Connection(" & iCuPara & ")\ProductRef"
                    Anz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath0)
                    ' ProductRef holds only the productId texts, one per ProductRef child.
                    For k = 0 To Anz - 1
                        ReDim Preserve CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ProductRef(k)
                        sPath0 = "IODevice\CommNetworkProfile\TransportLayers" & _
                            "\PhysicalLayer\Connection(" & iCuPara & ")" & _
                            "\ProductRef(" & k & ")"
                        CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ProductRef(k) = _
                        xLib.XmlGetValue(sXMLIODD, sPath0, "productId")
                    Next
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Description.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Description", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionTypeT = _
                        GetConnectionTypeT(sXMLIODD, sPath)
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionSymbol = _
                        xLib.XmlGetValue(sXMLIODD, sPath, "connectionSymbol")
                    ' An empty connectionSymbol adds no associated file and loads no image.
                    If CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionSymbol <> "" Then
                        AddToAssociatedFiles(Me.CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionSymbol, AssociatedFiles, 0)
                        CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionSymbolImg = LoadImage( _
                            GetPathWithSlash(IODDFileName) & CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).ConnectionSymbol)
                    End If

                    ' Each wire reads Name, color and function at "\WireN". An absent wire gives
                    ' color none and function notDefined.
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire1.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire1\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire1.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire1")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire1.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire1")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire2.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire2\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire2.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire2")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire2.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire2")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire3.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire3\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire3.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire3")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire3.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire3")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire4.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire4\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire4.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire4")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire4.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire4")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire5.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire5\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire5.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire5")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire5.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire5")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire6.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire6\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire6.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire6")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire6.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire6")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire7.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire7\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire7.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire7")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire7.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire7")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire8.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire8\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire8.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire8")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire8.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire8")

                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire9.Name.textId = _
                        xLib.XmlGetValue(sXMLIODD, sPath & "\Wire9\Name", "textId")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire9.color = _
                        GetWireColor(sXMLIODD, sPath & "\Wire9")
                    CommNetworkProfile.TransportLayers.PhysicalLayer.Connection(iCuPara).Wire9.wireFunction = _
                        GetWireFunction(sXMLIODD, sPath & "\Wire9")

                Next

                'Test
                sPath = "IODevice\CommNetworkProfile\Test\Config1"
                ' Test configurations Config1 to Config3 each hold an index number and a testValue
                ' text. Config7 adds a list of event triggers.
                CommNetworkProfile.Test.Config1.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config1.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config2"
                CommNetworkProfile.Test.Config2.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config2.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config3"
                CommNetworkProfile.Test.Config3.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config3.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config7"
                CommNetworkProfile.Test.Config7.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                sPath = "IODevice\CommNetworkProfile\Test\Config7\EventTrigger"
                ' appearValue and disappearValue are converted from Val to Byte.
                iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
                For iCuPara = 0 To iAnz - 1
                    ReDim Preserve CommNetworkProfile.Test.Config7.EventTrigger(iCuPara)
                    sPath = "IODevice\CommNetworkProfile\Test" & _
                        "\Config7\EventTrigger(" & iCuPara & ")"
                    CommNetworkProfile.Test.Config7.EventTrigger(iCuPara).appearValue = _
                        Val(xLib.XmlGetValue(sXMLIODD, sPath, "appearValue"))
                    CommNetworkProfile.Test.Config7.EventTrigger(iCuPara).disappearValue = _
                        Val(xLib.XmlGetValue(sXMLIODD, sPath, "disappearValue"))
                Next
            ' The wireless profile reads the revision, only minCycleTime from the physical layer,
            ' and the same test configuration as the wired profile.
            Case "IOLinkWirelessCommNetworkProfileT"
                sTemp = xLib.XmlGetValue(sXMLIODD, sPath, "iolinkRevision")
                Select Case sTemp
                    Case "V1.0" : CommNetworkProfile.iolinkRevision = eIOLRevision.V10
                    Case "V1.1" : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                    Case Else : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                End Select
                'TransportLayers
                'PhysicalLayer
                sPath = "IODevice\CommNetworkProfile\TransportLayers\PhysicalLayer"
                CommNetworkProfile.TransportLayers.PhysicalLayer.minCycleTime = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "minCycleTime")

                'Test
                sPath = "IODevice\CommNetworkProfile\Test\Config1"
                CommNetworkProfile.Test.Config1.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config1.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config2"
                CommNetworkProfile.Test.Config2.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config2.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config3"
                CommNetworkProfile.Test.Config3.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                CommNetworkProfile.Test.Config3.testValue = xLib.XmlGetValue(sXMLIODD, sPath, "testValue")

                sPath = "IODevice\CommNetworkProfile\Test\Config7"
                CommNetworkProfile.Test.Config7.index = Val(xLib.XmlGetValue(sXMLIODD, sPath, "index"))
                sPath = "IODevice\CommNetworkProfile\Test\Config7\EventTrigger"
                iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
                For iCuPara = 0 To iAnz - 1
                    ReDim Preserve CommNetworkProfile.Test.Config7.EventTrigger(iCuPara)
                    sPath = "IODevice\CommNetworkProfile\Test" & _
                        "\Config7\EventTrigger(" & iCuPara & ")"
                    CommNetworkProfile.Test.Config7.EventTrigger(iCuPara).appearValue = _
                        Val(xLib.XmlGetValue(sXMLIODD, sPath, "appearValue"))
                    CommNetworkProfile.Test.Config7.EventTrigger(iCuPara).disappearValue = _
                        Val(xLib.XmlGetValue(sXMLIODD, sPath, "disappearValue"))
                Next

            ' This profile reads only the revision and minCycleTime; Test is left as it was.
            Case "IOFBCommNetworkProfileT"
                sTemp = xLib.XmlGetValue(sXMLIODD, sPath, "iolinkRevision")
                Select Case sTemp
                    Case "V1.0" : CommNetworkProfile.iolinkRevision = eIOLRevision.V10
                    Case "V1.1" : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                    Case Else : CommNetworkProfile.iolinkRevision = eIOLRevision.V11
                End Select
                'TransportLayers
                'PhysicalLayer
                sPath = "IODevice\CommNetworkProfile\TransportLayers\PhysicalLayer"
                CommNetworkProfile.TransportLayers.PhysicalLayer.minCycleTime = _
                    xLib.XmlGetValue(sXMLIODD, sPath, "minCycleTime")
        End Select


        'für alle!!!!

        'ExternalTextCollection
        ReDim Preserve ExternalTextCollection.Language(0)
        Dim iS0 As Integer

        ' The ReDim Preserve above keeps slot 0 and drops any other slots left by an earlier call.
        ' The primary language then goes into slot 0.
        sPath = "IODevice\ExternalTextCollection\PrimaryLanguage"
        ' xml:lang names a clsText.e_Language member; any other language gives -1 (GetLanguage).
        ExternalTextCollection.Language(0).xmllang = GetLanguage(xLib.XmlGetValue(sXMLIODD, sPath, "xml:lang"))
        sPath = "IODevice\ExternalTextCollection\PrimaryLanguage\Text"
        ' Primary texts are read on every call; TextRedefine entries are read only with all True.
        iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
        For iS0 = 0 To iAnz - 1
            ReDim Preserve ExternalTextCollection.Language(0).Text(iS0)
            sPath = "IODevice\ExternalTextCollection\PrimaryLanguage" & _
                "\Text(" & iS0 & ")"
            ExternalTextCollection.Language(0).Text(iS0).id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
            ExternalTextCollection.Language(0).Text(iS0).value = xLib.XmlGetValue(sXMLIODD, sPath, "value")
        Next

        If all Then
            sPath = "IODevice\ExternalTextCollection\PrimaryLanguage\TextRedefine"
            iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iS0 = 0 To iAnz - 1
                ReDim Preserve ExternalTextCollection.Language(0).TextRedefine(iS0)
                sPath = "IODevice\ExternalTextCollection\PrimaryLanguage" & _
                    "\TextRedefine(" & iS0 & ")"
                ExternalTextCollection.Language(0).TextRedefine(iS0).id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                ExternalTextCollection.Language(0).TextRedefine(iS0).value = xLib.XmlGetValue(sXMLIODD, sPath, "value")

            Next
        End If

        'restliche Languages
        sPath = "IODevice\ExternalTextCollection\Language"
        ' Language elements are addressed from 0 but stored from slot 1. With two Language
        ' elements, Language(0) goes to slot 1 and Language(1) goes to slot 2.
        iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
        Dim iCuLang, iTextAnzahl As Integer
        For iCuLang = 1 To iAnz
            ReDim Preserve ExternalTextCollection.Language(iCuLang)
            sPath = "IODevice\ExternalTextCollection\Language(" & (iCuLang - 1) & ")"
            ExternalTextCollection.Language(iCuLang).xmllang = GetLanguage(xLib.XmlGetValue(sXMLIODD, sPath, "xml:lang"))
            sPath = "IODevice\ExternalTextCollection\Language(" & (iCuLang - 1) & ")\Text"
            iTextAnzahl = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iS0 = 0 To iTextAnzahl - 1
                ReDim Preserve ExternalTextCollection.Language(iCuLang).Text(iS0)
                sPath = "IODevice\ExternalTextCollection\Language(" & (iCuLang - 1) & ")\Text(" & iS0 & ")"
                ExternalTextCollection.Language(iCuLang).Text(iS0).id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                ExternalTextCollection.Language(iCuLang).Text(iS0).value = xLib.XmlGetValue(sXMLIODD, sPath, "value")

            Next

            ' Redefinitions of the other languages are read even with all False, unlike those of
            ' the primary language.
            sPath = "IODevice\ExternalTextCollection\Language(" & (iCuLang - 1) & ")\TextRedefine"
            iTextAnzahl = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
            For iS0 = 0 To iTextAnzahl - 1
                ReDim Preserve ExternalTextCollection.Language(iCuLang).TextRedefine(iS0)
                sPath = "IODevice\ExternalTextCollection\Language(" & (iCuLang - 1) & ")\TextRedefine(" & iS0 & ")"
                ExternalTextCollection.Language(iCuLang).TextRedefine(iS0).id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                ExternalTextCollection.Language(iCuLang).TextRedefine(iS0).value = xLib.XmlGetValue(sXMLIODD, sPath, "value")

            Next

        Next

        'Stamp
        sPath = "IODevice\Stamp"

        ' crc is converted from Val to UInt32.
        Stamp.crc = Val(xLib.XmlGetValue(sXMLIODD, sPath, "crc"))
        If all Then
            sPath = "IODevice\Stamp\Checker"
            Stamp.Checker.Name = xLib.XmlGetValue(sXMLIODD, sPath, "name")
            Stamp.Checker.version = xLib.XmlGetValue(sXMLIODD, sPath, "version")

        End If

        Return clsErr.Code.NoError
    End Function
    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen Datatype
    Friend Function ReadIODDDatatype(ByRef sIODD As String, ByVal Path As String, _
        ByRef Datatype As s_Datatype) As Boolean
        ' Bemerkung : Dieser Funktion ruft ReadIODDRecord und ReadIODDSimpleDatatype auf

        Dim Pfad As String
        ' Reads the datatype element at Path itself, not a child of it. id and Name are read for
        ' every type, then the fields of its xsi:type. ArrayT also reads its element type from the
        ' SimpleDatatype and DatatypeRef children, and RecordT reads its RecordItem children.
        ' Union, time and none types keep only id and Name.
        Pfad = Path


        'SimpleDatatype oder RecordT, array, oder UnionT
        Datatype.xsitype = GetDataTypeT(sIODD, Path, "xsi:type")
        Datatype.id = xLib.XmlGetValue(sIODD, Path, "id")
        Datatype.Name.textId = xLib.XmlGetValue(sIODD, Path & "\Name", "textId")

        Dim e_DataType As eDataTypeT = Datatype.xsitype
        Select Case e_DataType
            Case eDataTypeT.ArrayT
                ' subindexAccessSupported passes True as the second argument of StrToBool, as the
                ' RecordT branch does.
                Datatype.subindexAccessSupported = xLib.StrToBool(xLib.XmlGetValue(sIODD, Path, "subindexAccessSupported"), True) 'bei Record auch!!!!!
                ' count is the Val of the attribute, so an absent count gives 0.
                Datatype.count = Val(xLib.XmlGetValue(sIODD, Path, "count"))
                ' An array reads both a SimpleDatatype child and a DatatypeRef child; whichever is
                ' present supplies the element type.
                ReadIODDSimpleDatatype(sIODD, Path, Datatype.SimpleDatatype)
                ReadIODDDatatypeRef(sIODD, Path, Datatype.DatatypeRef) 'Hinweis zu beachten....

            Case eDataTypeT.BooleanT
                ReadIODDSingleValues(sIODD, Path, Datatype.SingleValue)
            Case eDataTypeT.Float32T
                ReadIODDSingleValues(sIODD, Path, Datatype.SingleValue)
                ReadIODDValueRanges(sIODD, Path, Datatype.ValueRange)
            Case eDataTypeT.UIntegerT, eDataTypeT.IntegerT
                ' Integer types store bitLength and may list single values and value ranges.
                Datatype.bitLength = Val(xLib.XmlGetValue(sIODD, Path, "bitLength"))
                ReadIODDSingleValues(sIODD, Path, Datatype.SingleValue)
                ReadIODDValueRanges(sIODD, Path, Datatype.ValueRange)
            Case eDataTypeT.OctetStringT
                Datatype.fixedLength = Val(xLib.XmlGetValue(sIODD, Path, "fixedLength"))
            Case eDataTypeT.RecordT
                Datatype.subindexAccessSupported = xLib.StrToBool(xLib.XmlGetValue(sIODD, Path, "subindexAccessSupported"), True) 'bei Record auch!!!!!
                Datatype.bitLength = Val(xLib.XmlGetValue(sIODD, Path, "bitLength"))
                ' RecordT reads each RecordItem child, each with its own simple datatype or
                ' datatype reference.
                ReadIODDRecordItems(sIODD, Path, Datatype.RecordItem)
            Case eDataTypeT.StringT
                Datatype.fixedLength = Val(xLib.XmlGetValue(sIODD, Path, "fixedLength"))
                ' StringT stores fixedLength and the encoding mapped by GetEncoding.
                Datatype.encoding = GetEncoding(sIODD, Path, "encoding")

            ' Union and time types, and none, need nothing beyond id and Name here.
            Case eDataTypeT.ProcessDataInUnionT, eDataTypeT.ProcessDataOutUnionT, _
                eDataTypeT.ProcessDataUnionT

            Case eDataTypeT.TimeSpanT, eDataTypeT.TimeT


            Case eDataTypeT.none

            Case Else
                If e_DataType.ToString <> "" Then
                End If

        End Select

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen der Recordinformationen
    ' Bemerkung : Dieser Funktion findet Recordinformationen 
    Friend Function ReadIODDRecordItemInfo(ByRef sIODD As String, _
        ByVal Path As String, ByRef RecordItemInfo() As s_RecordItemInfo) As Boolean
        ' Singular variant: Path already ends in the element name, and only "(n)" is appended.
        ' ReadIODDRecordItemInfos appends "\RecordItemInfo" itself. Both fill the same fields.
        Dim i As Integer, anzahl As Integer

        anzahl = xLib.XmlGetNumberOfElements(sIODD, Path)
        For i = 0 To anzahl - 1
            ReDim Preserve RecordItemInfo(i)
            RecordItemInfo(i).subindex = _
                Val(xLib.XmlGetValue(sIODD, Path & "(" & i & ")", "subindex"))
            RecordItemInfo(i).defaultValue = _
                xLib.XmlGetValue(sIODD, Path & "(" & i & ")", "defaultValue")
            RecordItemInfo(i).excludedFromDataStorage = _
                xLib.StrToBool(xLib.XmlGetValue(sIODD, Path & "(" & i & ")", _
                "excludedFromDataStorage"), False)
            RecordItemInfo(i).modifiesOtherVariables = _
                xLib.StrToBool(xLib.XmlGetValue(sIODD, Path & "(" & i & ")", _
                "modifiesOtherVariables"), False)
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen SimpleDatatype
    ' Bemerkung : Dieser Funktion ruft ReadIODDSingleValue und ReadIODDValueRange auf
    Private Function ReadIODDSimpleDatatype(ByRef sIODD As String, _
        ByVal Path As String, ByRef SimpleDatatype As s_SimpleDatatype) As Boolean

        Dim Pfad As String
        ' Reads the SimpleDatatype child of Path, not Path itself. An absent child gives xsitype
        ' none and fills nothing else. False is returned only from Case Else, for an xsitype
        ' outside the listed members.
        Pfad = Path & "\SimpleDatatype"

        SimpleDatatype.xsitype = GetDataTypeT(sIODD, Pfad, "xsi:type")
        SimpleDatatype.id = _
            xLib.XmlGetValue(sIODD, Pfad, "id")
        SimpleDatatype.Name.textId = _
            xLib.XmlGetValue(sIODD, Pfad & "\Name", "textId")

        Dim e_DataType As eDataTypeT = SimpleDatatype.xsitype
        Select Case e_DataType
            Case eDataTypeT.BooleanT
                ReadIODDSingleValues(sIODD, Pfad, SimpleDatatype.SingleValue)
            Case eDataTypeT.Float32T
                ReadIODDSingleValues(sIODD, Pfad, SimpleDatatype.SingleValue)
                ReadIODDValueRanges(sIODD, Pfad, SimpleDatatype.ValueRange)
            Case eDataTypeT.UIntegerT, eDataTypeT.IntegerT
                SimpleDatatype.bitLength = _
                    Val(xLib.XmlGetValue(sIODD, Pfad, "bitLength"))
                ReadIODDSingleValues(sIODD, Pfad, SimpleDatatype.SingleValue)
                ReadIODDValueRanges(sIODD, Pfad, SimpleDatatype.ValueRange)
            Case eDataTypeT.OctetStringT
                SimpleDatatype.fixedLength = _
                    Val(xLib.XmlGetValue(sIODD, Pfad, "fixedLength"))
            Case eDataTypeT.StringT
                SimpleDatatype.fixedLength = _
                    Val(xLib.XmlGetValue(sIODD, Pfad, "fixedLength"))
                SimpleDatatype.encoding = GetEncoding(sIODD, Pfad, "encoding")
            Case eDataTypeT.TimeSpanT, eDataTypeT.TimeT

            Case eDataTypeT.none
            Case Else
                If e_DataType.ToString <> "" Then
                    Return False
                End If

        End Select

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen DatatypeRef
    Friend Function ReadIODDDatatypeRef(ByRef sIODD As String, ByVal Path As String, _
        ByRef iodev As s_DatatypeRef) As Boolean

        Dim Pfad As String
        ' Only datatypeId is read from the DatatypeRef child. Arrays and record items call this
        ' next to ReadIODDSimpleDatatype.
        Pfad = Path & "\DatatypeRef"

        iodev.datatypeId = _
            xLib.XmlGetValue(sIODD, Pfad, "datatypeId")

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen SingleValue
    Private Function ReadIODDSingleValues(ByRef sIODD As String, ByVal Path As String, _
        ByRef SingleValue() As s_SingleValue) As Boolean

        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Repeated-element pattern used by this and the helpers below. The children are counted,
        ' then for each one the array grows by one with ReDim Preserve and the child is read by
        ' its indexed path. With no children the loop does not run and the array is left as it
        ' was, which is Nothing for a fresh structure.
        Pfad = Path & "\SingleValue"

        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve SingleValue(iCounter)
            Pfad = Path & "\SingleValue(" & iCounter & ")"
            SingleValue(iCounter).value = _
                    xLib.XmlGetValue(sIODD, Pfad, "value")
            SingleValue(iCounter).Name.textId = _
                xLib.XmlGetValue(sIODD, Pfad & "\Name", "textId")
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen ValueRange
    Private Function ReadIODDValueRanges(ByRef sIODD As String, ByVal Path As String, _
        ByRef ValueRange() As s_ValueRange) As Boolean
        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Bounds are kept as text; no numeric conversion or order check is made.
        Pfad = Path & "\ValueRange"

        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve ValueRange(iCounter)
            Pfad = Path & "\ValueRange(" & iCounter & ")"
            ValueRange(iCounter).lowerValue = _
                     xLib.XmlGetValue(sIODD, Pfad, "lowerValue")

            ValueRange(iCounter).upperValue = _
                     xLib.XmlGetValue(sIODD, Pfad, "upperValue")
            ValueRange(iCounter).Name.textId = _
                xLib.XmlGetValue(sIODD, Pfad & "\Name", "textId")
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen RecordItems
    Private Function ReadIODDRecordItems(ByRef sIODD As String, ByVal Path As String, _
        ByRef RecordItem() As s_RecordItem) As Boolean

        Dim Pfad As String
        Dim i, anzahl As Integer

        ' Record items are read in XML order, and subindex is converted from Val to Byte.
        Pfad = Path & "\RecordItem"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For i = 0 To anzahl - 1
            ReDim Preserve RecordItem(i)
            Pfad = Path & "\RecordItem(" & i & ")"
            RecordItem(i).subindex = _
                Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
            RecordItem(i).bitOffset = _
                xLib.XmlGetValue(sIODD, Pfad, "bitOffset")
            ' The restriction is parsed by GetAccessRights, so a text that names no eAccessRights
            ' member throws.
            RecordItem(i).accessRightRestriction = _
                GetAccessRights(sIODD, Pfad, "accessRightRestriction")

            RecordItem(i).Name.textId = _
                xLib.XmlGetValue(sIODD, Pfad & "\Name", "textId")
            RecordItem(i).Description.textId = _
                xLib.XmlGetValue(sIODD, Pfad & "\Description", "textId")

            ' Each record item reads both a SimpleDatatype and a DatatypeRef child of its own
            ' element.
            ReadIODDSimpleDatatype(sIODD, Pfad, RecordItem(i).SimpleDatatype)
            ReadIODDDatatypeRef(sIODD, Pfad, RecordItem(i).DatatypeRef)
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen StdSingleValues
    Private Function ReadIODDStdSingleValueRefs(ByRef sIODD As String, ByVal Path As String, _
        ByRef StdSingleValueRef() As s_StdSingleValueRef) As Boolean

        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Only the value attribute of each StdSingleValueRef is kept.
        Pfad = Path & "\StdSingleValueRef"

        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve StdSingleValueRef(iCounter)
            Pfad = Path & "\StdSingleValueRef(" & iCounter & ")"
            StdSingleValueRef(iCounter).value = _
                    xLib.XmlGetValue(sIODD, Pfad, "value")
        Next

        Return True
    End Function
    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen StdValueRange
    Private Function ReadIODDStdValueRangeRefs(ByRef sIODD As String, ByVal Path As String, _
        ByRef StdValueRangeRef() As s_StdValueRangeRef) As Boolean
        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Only the lower and upper values are kept, as text.
        Pfad = Path & "\StdValueRangeRef"

        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve StdValueRangeRef(iCounter)
            Pfad = Path & "\StdValueRangeRef(" & iCounter & ")"
            StdValueRangeRef(iCounter).lowerValue = _
                     xLib.XmlGetValue(sIODD, Pfad, "lowerValue")
            StdValueRangeRef(iCounter).upperValue = _
                     xLib.XmlGetValue(sIODD, Pfad, "upperValue")
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen StdRecordItemRef()
    Private Function ReadIODDStdRecordItemRefs(ByRef sIODD As String, ByVal Path As String, _
        ByRef StdRecordItemRef() As s_StdRecordItemRef) As Boolean

        Dim Pfad As String
        Dim i, anzahl As Integer

        ' Each StdRecordItemRef may carry standard refs as well as its own single values and
        ' ranges, and all four lists are read.
        Pfad = Path & "\StdRecordItemRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For i = 0 To anzahl - 1
            ReDim Preserve StdRecordItemRef(i)
            Pfad = Path & "\StdRecordItemRef(" & i & ")"
            StdRecordItemRef(i).defaultValue = _
                xLib.XmlGetValue(sIODD, Pfad, "defaultValue")
            StdRecordItemRef(i).subindex = _
                Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
            ReadIODDStdSingleValueRefs(sIODD, Pfad, StdRecordItemRef(i).StdSingleValueRef)
            ReadIODDStdValueRangeRefs(sIODD, Pfad, StdRecordItemRef(i).StdValueRangeRef)

            'hinzugefügt für Datatype()
            ReadIODDSingleValues(sIODD, Pfad, StdRecordItemRef(i).SingleValue)
            ReadIODDValueRanges(sIODD, Pfad, StdRecordItemRef(i).ValueRange)
        Next

        Return True
    End Function

    '-------------------------------------------------------------------------------
    ' Bedeutung : Einlesen RecordItemInfos
    Friend Function ReadIODDRecordItemInfos(ByRef sIODD As String, ByVal Path As String, _
        ByRef RecordItemInfo() As s_RecordItemInfo) As Boolean

        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Plural variant for a Variable: appends "\RecordItemInfo" to the variable path. subindex
        ' is converted from Val to Byte.
        Pfad = Path & "\RecordItemInfo"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve RecordItemInfo(iCounter)
            Pfad = Path & "\RecordItemInfo(" & iCounter & ")"
            RecordItemInfo(iCounter).subindex = _
                Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
            RecordItemInfo(iCounter).defaultValue = _
                xLib.XmlGetValue(sIODD, Pfad, "defaultValue")
            RecordItemInfo(iCounter).excludedFromDataStorage = _
                xLib.StrToBool(xLib.XmlGetValue(sIODD, Pfad, "excludedFromDataStorage"), False)
            RecordItemInfo(iCounter).modifiesOtherVariables = _
                xLib.StrToBool(xLib.XmlGetValue(sIODD, Pfad, "modifiesOtherVariables"), False)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Reads the Condition child and marks the variable it names. The search runs through Variable,
    ''' then DirectParameterOverlay, then StdVariableRef, and stops once Bedingung turns True. A
    ''' non-zero subindex is added once to the _ConditionSubindex of the target; subindex 0 marks
    ''' the whole variable. Each MenuRef condition is read twice, by ReadIODDMenuRefs and by
    ''' ReadIODDUIMenuRefs, and the duplicate check keeps the list unique.
    ''' </summary>
    Private Function ReadIODDCondition(ByRef sIODD As String, ByVal Path As String, ByRef Condition As s_Condition) As Boolean
        Dim Pfad As String, Bedingung As Boolean, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer

        Pfad = Path & "\Condition"
        Condition.variableId = xLib.XmlGetValue(sIODD, Pfad, "variableId")
        ' An absent subindex gives 0, which stands for the whole variable in the checks below.
        Condition.subindex = Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
        Condition.value = xLib.XmlGetValue(sIODD, Pfad, "value")

        ' Without a variableId there is nothing to mark.
        If IsNothing(Condition.variableId) Then Return True

        Bedingung = False

        'Variable - StdVariableRef
        If Not IsNothing(ProfileBody.DeviceFunction.VariableCollection.Variable) Then
            For i = 0 To ProfileBody.DeviceFunction.VariableCollection.Variable.Length - 1
                If ProfileBody.DeviceFunction.VariableCollection.Variable(i).id = Condition.variableId Then
                    ProfileBody.DeviceFunction.VariableCollection.Variable(i)._IsCondition = True
                    ' An empty array is created first, so that For Each and Length below work on a
                    ' variable with no earlier conditions.
                    If IsNothing(ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex) Then
                        ReDim ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex(-1)
                    End If
                    ' Sets Bedingung when the subindex is already listed, which also stops the
                    ' searches in the other collections.
                    For Each j In ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex
                        If j = Condition.subindex Then
                            Bedingung = True
                        End If
                    Next
                    If Not Bedingung And Condition.subindex > 0 Then
                        ' Grows the list by one and stores the new subindex last, so {2} and
                        ' subindex 5 give {2, 5}. Exit For then ends the Variable search.
                        ReDim Preserve ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex.Length)
                        ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.Variable(i)._ConditionSubindex.Length - 1) = Condition.subindex
                        Bedingung = True
                        Exit For
                    ElseIf Not Bedingung And Condition.subindex = 0 Then
                        'dann nur für ganzes Array gültig
                        ProfileBody.DeviceFunction.VariableCollection.Variable(i)._IsCondition = True
                        Bedingung = True
                    End If
                End If
            Next
        End If
        'DirectParameterOverlay
        If Not Bedingung AndAlso Not IsNothing(ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay) Then
            ' Reached only when no Variable matched.
            If ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay.id = Condition.variableId Then
                ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._IsCondition = True
                If IsNothing(ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex) Then
                    ReDim ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex(-1)
                End If
                For Each k In ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex
                    If k = Condition.subindex Then
                        Bedingung = True
                    End If
                Next
                If Not Bedingung And Condition.subindex > 0 Then
                    ReDim Preserve ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex.Length)
                    ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.DirectParameterOverlay._ConditionSubindex.Length - 1) = Condition.subindex
                    Bedingung = True
                End If
            End If
        End If

        ' StdVariableRef is searched last, with the same subindex rules as Variable.
        If Not Bedingung Then
            For l = 0 To ProfileBody.DeviceFunction.VariableCollection.StdVariableRef.Length - 1
                If ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l).id = Condition.variableId Then
                    ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._IsCondition = True
                    If IsNothing(ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex) Then
                        ReDim ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex(-1)
                    End If
                    For Each m In ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex
                        If m = Condition.subindex Then
                            Bedingung = True
                        End If
                    Next
                    If Not Bedingung And Condition.subindex > 0 Then
                        ReDim Preserve ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex.Length)
                        ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex(ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._ConditionSubindex.Length - 1) = Condition.subindex
                        Bedingung = True
                        Exit For
                    ElseIf Not Bedingung And Condition.subindex = 0 Then
                        'dann nur für ganzes Array gültig
                        ProfileBody.DeviceFunction.VariableCollection.StdVariableRef(l)._IsCondition = True
                        Bedingung = True
                    End If
                End If
            Next
        End If

        Return True
    End Function
    ''' <summary>
    ''' Reads the ProcessDataIn or ProcessDataOut element at Path. With SafeBytes above 0, record
    ''' items whose bitOffset is at or beyond Datatype.bitLength minus SafeBytes times 8 are marked
    ''' safeItem. For example, bitLength 48 with 2 safe bytes gives a limit of 32, so items at
    ''' offsets 32 and 40 are safe and those below are not.
    ''' </summary>
    Private Function ReadIODDProcessDataIO(ByRef sIODD As String, ByVal Path As String, ByRef ProcessDataIO As s_ProcessDataIO, ByVal SafeBytes As Integer) As Boolean
        Dim iCounter As Integer

        ProcessDataIO.id = xLib.XmlGetValue(sIODD, Path, "id")
        ReadIODDDatatype(sIODD, Path & "\Datatype", ProcessDataIO.Datatype)
        ReadIODDDatatypeRef(sIODD, Path, ProcessDataIO.DatatypeRef)
        'RecordItem für safe Bytes kennzeichnen
        If SafeBytes > 0 AndAlso Not IsNothing(ProcessDataIO.Datatype.RecordItem) Then
            For iCounter = 0 To ProcessDataIO.Datatype.RecordItem.Length - 1
                ' The limit uses the bitLength of the record datatype. The bitLength of the
                ' element itself is read only afterwards.
                If Val(ProcessDataIO.Datatype.RecordItem(iCounter).bitOffset) >= (ProcessDataIO.Datatype.bitLength - (SafeBytes * 8)) Then
                    ProcessDataIO.Datatype.RecordItem(iCounter).safeItem = True
                End If
            Next
        End If
        ProcessDataIO.bitLength = Val(xLib.XmlGetValue(sIODD, Path, "bitLength"))
        ProcessDataIO.Name.textId = xLib.XmlGetValue(sIODD, Path & "\Name", "textId")

        Return True
    End Function
    ''' <summary>
    ''' Fills the plain VariableRef list of a menu or event, without positions or type tags.
    ''' ReadIODDUIVariableRefs reads the same elements into UIRef.
    ''' </summary>
    Private Function ReadIODDVariableRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIVariableRef() As s_UIVariableRef) As Boolean
        Dim Pfad As String
        Dim i, anzahl As Integer

        Pfad = Path & "\VariableRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For i = 0 To anzahl - 1
            ReDim Preserve UIVariableRef(i)
            Pfad = Path & "\VariableRef(" & i & ")"
            UIVariableRef(i).gradient = xLib.XmlGetValue(sIODD, Pfad, "gradient")
            UIVariableRef(i).offset = xLib.XmlGetValue(sIODD, Pfad, "offset")
            UIVariableRef(i).unitCode = xLib.XmlGetValue(sIODD, Pfad, "unitCode")
            UIVariableRef(i).accessRightRestriction = GetAccessRights(sIODD, Pfad, "accessRightRestriction")
            UIVariableRef(i).displayFormat = xLib.XmlGetValue(sIODD, Pfad, "displayFormat")
            UIVariableRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad, "buttonValue")
            ' When buttonValue is not an attribute of the reference, it is taken from a Button
            ' child.
            If IsNothing(UIVariableRef(i).buttonValue) Then UIVariableRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad + "\Button", "buttonValue")

            UIVariableRef(i).variableId = xLib.XmlGetValue(sIODD, Pfad, "variableId")
        Next

        Return True
    End Function
    ''' <summary>
    ''' Same as ReadIODDVariableRefs, for RecordItemRef elements, with subindex added as a Byte.
    ''' </summary>
    Private Function ReadIODDRecordItemRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIRecordItemRef() As s_UIRecordItemRef) As Boolean
        Dim Pfad As String
        Dim i, anzahl As Integer

        Pfad = Path & "\RecordItemRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For i = 0 To anzahl - 1
            ReDim Preserve UIRecordItemRef(i)
            Pfad = Path & "\RecordItemRef(" & i & ")"
            UIRecordItemRef(i).gradient = xLib.XmlGetValue(sIODD, Pfad, "gradient")
            UIRecordItemRef(i).offset = xLib.XmlGetValue(sIODD, Pfad, "offset")
            UIRecordItemRef(i).unitCode = xLib.XmlGetValue(sIODD, Pfad, "unitCode")
            UIRecordItemRef(i).accessRightRestriction = GetAccessRights(sIODD, Pfad, "accessRightRestriction")
            UIRecordItemRef(i).displayFormat = xLib.XmlGetValue(sIODD, Pfad, "displayFormat")
            UIRecordItemRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad, "buttonValue")
            If IsNothing(UIRecordItemRef(i).buttonValue) Then UIRecordItemRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad + "\Button", "buttonValue")
            UIRecordItemRef(i).variableId = xLib.XmlGetValue(sIODD, Pfad, "variableId")
            UIRecordItemRef(i).subindex = Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
        Next

        Return True
    End Function

    ''' <summary>
    ''' Reads the menuId and the Condition of each MenuRef. Reading the condition also marks the
    ''' referenced variable.
    ''' </summary>
    Private Function ReadIODDMenuRefs(ByRef sIODD As String, ByVal Path As String, ByRef MenuRef() As s_MenuRef) As Boolean
        Dim Pfad As String
        Dim i, anzahl As Integer

        Pfad = Path & "\MenuRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For i = 0 To anzahl - 1
            ReDim Preserve MenuRef(i)
            Pfad = Path & "\MenuRef(" & i & ")"
            MenuRef(i).menuId = xLib.XmlGetValue(sIODD, Pfad, "menuId")
            ReadIODDCondition(sIODD, Pfad, MenuRef(i).Condition)
        Next

        Return True
    End Function
    ''' <summary>
    ''' Empties UIRef first, because the three helpers grow it through UIRef.Length and need an
    ''' array, not Nothing. After all three kinds are appended, the entries are sorted by their
    ''' position in the XML text.
    ''' </summary>
    Private Function ReadIODDUIRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIRef() As s_UIRef) As Boolean
        ReDim UIRef(-1)
        ReadIODDUIVariableRefs(sIODD, Path, UIRef)
        ReadIODDUIRecordItemRefs(sIODD, Path, UIRef)
        ReadIODDUIMenuRefs(sIODD, Path, UIRef)

        If Not IsNothing(UIRef) Then
            Dim Anordnung(UIRef.Length - 1) As Int64, i As Int32
            For i = 0 To UIRef.Length - 1
                Anordnung(i) = Val(UIRef(i).Zeile.ToString + Right("0000000" + UIRef(i).Spalte.ToString, 7))
            Next
            ' Array.Sort with a key array reorders UIRef in step with Anordnung. The sort is not
            ' stable, so entries with equal keys, such as several at position 0, may come out in
            ' any order.
            Array.Sort(Anordnung, UIRef)
        End If
    End Function
    Private Function ReadIODDUIVariableRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIRef() As s_UIRef) As Boolean
        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Appends one s_UIRef per VariableRef child to UIRef, which must already exist. It records
        ' where each element sits in the XML text so that ReadIODDUIRefs can sort.
        Pfad = Path & "\VariableRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ' Grows the array by one; the new slot is the last one, at UIRef.Length - 1.
            ReDim Preserve UIRef(UIRef.Length)
            Pfad = Path & "\VariableRef(" & iCounter & ")"
            Dim i As Integer = UIRef.Length - 1
            Dim sPathMenu As String, iMenu As Integer
            Dim sPathEvent As String, iEvent As Integer
            UIRef(i).type = eUIRef.UIVariableRef
            ' VariableRef entries have no subindex, so 0 is stored.
            UIRef(i).subindex = 0
            UIRef(i).gradient = xLib.XmlGetValue(sIODD, Pfad, "gradient")
            UIRef(i).offset = xLib.XmlGetValue(sIODD, Pfad, "offset")
            UIRef(i).unitCode = xLib.XmlGetValue(sIODD, Pfad, "unitCode")
            UIRef(i).accessRightRestriction = GetAccessRights(sIODD, Pfad, "accessRightRestriction")
            UIRef(i).displayFormat = xLib.XmlGetValue(sIODD, Pfad, "displayFormat")
            UIRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad, "buttonValue")
            If IsNothing(UIRef(i).buttonValue) Then
                UIRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad & "\Button", "buttonValue")
            End If
            UIRef(i).variableId = xLib.XmlGetValue(sIODD, Pfad, "variableId")
            UIRef(i).Zeile = 0
            UIRef(i).Spalte = 0
            ' A path under MenuCollection is treated as a menu, and any other path as an event.
            If InStr(Pfad, "MenuCollection") > 0 Then
                ' Takes the zero-based menu number after "Menu(" and adds 1 for the one-based
                ' XPath index, so "...\Menu(3)\VariableRef(0)" gives 4. "MenuCollection" contains
                ' no "Menu(", so it is not matched.
                iMenu = CInt(Val(Mid(Pfad, InStr(Pfad, "Menu(") + 5))) + 1
                ' With a button, revision V10 looks for the VariableRef that carries that
                ' buttonValue, while later revisions look for the Button child with that value.
                ' Without a button, the unitCode, if present, or else only the variableId narrows
                ' the search.
                If UIRef(i).buttonValue <> "" Then
                    If IOLCommNetProfile.IOLRevision = eIOLRevision.V10 Then
                        sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:VariableRef[@variableId=""" & UIRef(i).variableId & """]", "buttonValue", UIRef(i).buttonValue, "")
                    Else
                        sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:VariableRef[@variableId=""" & UIRef(i).variableId & """]/iodd:Button[@buttonValue=""" & UIRef(i).buttonValue & """]", "", "", "")
                    End If

                ElseIf UIRef(i).unitCode <> "" Then
                    sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:VariableRef[@variableId=""" & UIRef(i).variableId & """]", "unitCode", UIRef(i).unitCode, "")
                Else
                    sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:VariableRef[@variableId=""" & UIRef(i).variableId & """]", "", "", "")
                End If
                ' Val reads only the leading number. Zeile is taken from the sixth character of
                ' the text xLib.GetLineColumn returns. Spalte is taken from the seventh character after the
                ' first "column". Zeile and Spalte are both preset to 0 above.
                UIRef(i).Zeile = Val(Mid(sPathMenu, 6))
                UIRef(i).Spalte = Val(Mid(sPathMenu, InStr(sPathMenu, "column") + 7))
            Else
                ' Event number after "Event(" plus 1, so "Event(2)" gives 3.
                iEvent = CInt(Val(Mid(Pfad, InStr(Pfad, "Event(") + 6))) + 1
                sPathEvent = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:EventCollection/iodd:Event[" & iEvent & "]/iodd:VariableRef[@variableId=""" & UIRef(i).variableId & """]", "", "", "")
                UIRef(i).Zeile = Val(Mid(sPathEvent, 6))
                UIRef(i).Spalte = Val(Mid(sPathEvent, InStr(sPathEvent, "column") + 7))
            End If
        Next

        Return True
    End Function
    Private Function ReadIODDUIRecordItemRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIRef() As s_UIRef) As Boolean
        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Same as ReadIODDUIVariableRefs, for RecordItemRef children. The XPath matches both
        ' variableId and subindex, and buttons get no revision split.
        Pfad = Path & "\RecordItemRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve UIRef(UIRef.Length)
            Pfad = Path & "\RecordItemRef(" & iCounter & ")"
            Dim i As Integer = UIRef.Length - 1
            Dim sPathMenu As String, iMenu As Integer
            Dim sPathEvent As String, iEvent As Integer
            UIRef(i).type = eUIRef.UIRecordItemRef
            UIRef(i).gradient = xLib.XmlGetValue(sIODD, Pfad, "gradient")
            UIRef(i).offset = xLib.XmlGetValue(sIODD, Pfad, "offset")
            UIRef(i).unitCode = xLib.XmlGetValue(sIODD, Pfad, "unitCode")
            UIRef(i).accessRightRestriction = GetAccessRights(sIODD, Pfad, "accessRightRestriction")
            UIRef(i).displayFormat = xLib.XmlGetValue(sIODD, Pfad, "displayFormat")
            UIRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad, "buttonValue")
            If IsNothing(UIRef(i).buttonValue) Then
                UIRef(i).buttonValue = xLib.XmlGetValue(sIODD, Pfad & "\Button", "buttonValue")
            End If
            UIRef(i).variableId = xLib.XmlGetValue(sIODD, Pfad, "variableId")
            ' Record item refs carry a real subindex, converted from Val to Byte; it also appears
            ' in the XPath predicate below.
            UIRef(i).subindex = Val(xLib.XmlGetValue(sIODD, Pfad, "subindex"))
            UIRef(i).Zeile = 0
            UIRef(i).Spalte = 0
            If InStr(Pfad, "MenuCollection") > 0 Then
                iMenu = CInt(Val(Mid(Pfad, InStr(Pfad, "Menu(") + 5))) + 1
                If UIRef(i).buttonValue <> "" Then
                    sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:RecordItemRef[@variableId=""" & UIRef(i).variableId & """and @subindex=""" & UIRef(i).subindex & """]", "buttonValue", UIRef(i).buttonValue, "")
                ElseIf UIRef(i).unitCode <> "" Then
                    sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:RecordItemRef[@variableId=""" & UIRef(i).variableId & """and @subindex=""" & UIRef(i).subindex & """]", "unitCode", UIRef(i).unitCode, "")
                Else
                    sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:RecordItemRef[@variableId=""" & UIRef(i).variableId & """and @subindex=""" & UIRef(i).subindex & """]", "", "", "")
                End If
                UIRef(i).Zeile = Val(Mid(sPathMenu, 6))
                UIRef(i).Spalte = Val(Mid(sPathMenu, InStr(sPathMenu, "column") + 7))
            Else
                iEvent = CInt(Val(Mid(Pfad, InStr(Pfad, "Event(") + 6))) + 1
                sPathEvent = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:EventCollection/iodd:Event[" & iEvent & "]/iodd:RecordItemRef[@variableId=""" & UIRef(i).variableId & """and @subindex=""" & UIRef(i).subindex & """]", "", "", "")
                UIRef(i).Zeile = Val(Mid(sPathEvent, 6))
                UIRef(i).Spalte = Val(Mid(sPathEvent, InStr(sPathEvent, "column") + 7))
            End If
        Next

        Return True
    End Function
    Private Function ReadIODDUIMenuRefs(ByRef sIODD As String, ByVal Path As String, ByRef UIRef() As s_UIRef) As Boolean
        Dim Pfad As String
        Dim iCounter, anzahl As Integer

        ' Appends one MenuRef entry per child, with its Condition and its position.
        Pfad = Path & "\MenuRef"
        anzahl = xLib.XmlGetNumberOfElements(sIODD, Pfad)
        For iCounter = 0 To anzahl - 1
            ReDim Preserve UIRef(UIRef.Length)
            Pfad = Path & "\MenuRef(" & iCounter & ")"
            Dim i As Integer = UIRef.Length - 1
            Dim sPathMenu As String, iMenu As Integer
            UIRef(i).type = eUIRef.MenuRef
            UIRef(i).menuId = xLib.XmlGetValue(sIODD, Pfad, "menuId")
            ' Reads the condition a second time after ReadIODDMenuRefs, which is why
            ' ReadIODDCondition checks for duplicate subindices.
            ReadIODDCondition(sIODD, Pfad, UIRef(i).Condition)
            UIRef(i).Zeile = 0
            UIRef(i).Spalte = 0
            ' This always looks for "Menu(" in the path, because positions are only worked out for
            ' menus here. Zeile and Spalte come from the GetLineColumn text in the same way as for
            ' VariableRef.
            iMenu = CInt(Val(Mid(Pfad, InStr(Pfad, "Menu(") + 5))) + 1
            sPathMenu = xLib.GetLineColumn(sIODD, "/iodd:IODevice/iodd:ProfileBody/iodd:DeviceFunction/iodd:UserInterface/iodd:MenuCollection/iodd:Menu[" & iMenu & "]/iodd:MenuRef[@menuId=""" & UIRef(i).menuId & """]", "", "", "")
            UIRef(i).Zeile = Val(Mid(sPathMenu, 6))
            UIRef(i).Spalte = Val(Mid(sPathMenu, InStr(sPathMenu, "column") + 7))
        Next

        Return True
    End Function

    ' A language outside clsText.e_Language is kept as -1, which no selection matches.
    Private Function GetLanguage(ByVal xmllang As String) As clsText.e_Language
        ' IsDefined with a string needs an exact, case-sensitive member name, so Parse runs only
        ' with a valid name and does not throw.
        If [Enum].IsDefined(GetType(clsText.e_Language), xmllang) Then Return [Enum].Parse(GetType(clsText.e_Language), xmllang)
        Return -1
    End Function

    '-------------------------------------------------------------------------------
    ' Funktion  : Dateinamen zur Tabelle hinzupfügen
    Friend Sub AddToAssociatedFiles(ByVal file As String, _
        ByRef AssociatedFiles() As s_AssociatedFiles, _
        ByVal errorcode As clsErr.Code)
        ' Empty names add nothing. Otherwise one entry is appended. With errorcode NoError, the
        ' file is looked up with Dir under vPathToDevices, giving FileNotFound when it is missing,
        ' or NoError plus LastWriteTime when it is found. Any other errorcode is stored as given,
        ' without a lookup.
        If file = "" Then Exit Sub
        ' A Nothing array is started with one slot; otherwise the array grows by one.
        If IsNothing(AssociatedFiles) Then
            ReDim Preserve AssociatedFiles(0)
        Else
            ReDim Preserve AssociatedFiles(AssociatedFiles.Length)
        End If
        Dim i As Integer
        i = AssociatedFiles.Length - 1
        AssociatedFiles(i).Name = file
        If errorcode = clsErr.Code.NoError Then
            If Not IsNothing(file) Then
                If Dir(vPathToDevices & "\" & file) = "" Or file = "" Then
                    AssociatedFiles(i).errorcode = clsErr.Code.FileNotFound
                Else
                    AssociatedFiles(i).errorcode = clsErr.Code.NoError
                    AssociatedFiles(i).LastWriteTime = _
                        My.Computer.FileSystem.GetFileInfo(vPathToDevices & _
                        "\" & file).LastWriteTime
                End If
            Else
                AssociatedFiles(i).errorcode = clsErr.Code.FileNotFound
            End If
        Else
            AssociatedFiles(i).errorcode = errorcode
        End If
    End Sub

#Region "Einlesen ExternalTextDocument"
    '-------------------------------------------------------------------------------
    ' Funktion  : Einlesen eines ExternalTextDocuments
    Public Function ReadExternalTextDocument(ByRef bLF As Byte(), ByVal CRCIODD As UInt32) As clsErr.Code
        ' Reads a separate text document passed as bytes and checks its CRC against CRCIODD. It
        ' decodes the bytes and strips a BOM as ReadIODD does, then appends each Language to
        ' ExternalTextCollection. ReadIODD must run first, because Language.Count needs the array
        ' that ReadIODD creates.
        If Checker.CheckCRC(bLF, CRCIODD) <> clsErr.Code.NoError Then
            Return clsErr.Code.CRCError
        End If

        Dim iAnz As Integer

        Dim encoder As New UTF8Encoding
        Dim sXMLIODD As String = encoder.GetString(bLF)
        If sXMLIODD.Length < 3 Then
            Return clsErr.Code.XMLContentError
        End If
        'BOM
        If bLF(0) = &HEF And bLF(1) = &HBB And bLF(2) = &HBF Then
            sXMLIODD = Mid(sXMLIODD, 2)
        End If

        Dim sPath As String
        Dim iCu, iAn0, iAn, iC, h, iT As Integer

        'ExternalTextCollection
        sPath = "ExternalTextDocument\Language"
        iAnz = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
        ' New languages start after the existing slots, so with slots 0 to 2 filled the first new
        ' language goes to slot 3.
        iAn0 = ExternalTextCollection.Language.Count
        For iCu = 1 To iAnz
            sPath = "ExternalTextDocument\Language(" & (iCu - 1) & ")"
            ' An xml:lang that names no clsText.e_Language member returns
            ' IncorrectExternalTextLanguage at once. Languages appended before it stay in place.
            If [Enum].IsDefined(GetType(clsText.e_Language), xLib.XmlGetValue(sXMLIODD, sPath, "xml:lang")) Then
                ReDim Preserve ExternalTextCollection.Language(iAn0)
                ExternalTextCollection.Language(iAn0).xmllang = [Enum].Parse(GetType(clsText.e_Language), xLib.XmlGetValue(sXMLIODD, sPath, "xml:lang"))
                sPath = "ExternalTextDocument\Language(" & (iCu - 1) & ")\Text"
                iAn = xLib.XmlGetNumberOfElements(sXMLIODD, sPath)
                For iT = 0 To iAn - 1
                    ReDim Preserve ExternalTextCollection.Language(iAn0).Text(iT)
                    sPath = "ExternalTextDocument\Language(" & (iCu - 1) & ")\Text(" & iT & ")"
                    iC = iAn0
                    h = iT
                    ExternalTextCollection.Language(iC).Text(h).id = xLib.XmlGetValue(sXMLIODD, sPath, "id")
                    ExternalTextCollection.Language(iC).Text(h).value = xLib.XmlGetValue(sXMLIODD, sPath, "value")
                Next
                ' The slot counter moves on only after a language has been stored.
                iAn0 = iAn0 + 1
            Else
                Return clsErr.Code.IncorrectExternalTextLanguage
            End If
        Next

        Return clsErr.Code.NoError
    End Function

#End Region
End Class
