Imports IOLDT_DC

'---------------------------------------------------------------------------------------------------------------
' Ein Gerät an einem Master-Port: Instanzen aller Parameter (nach Index) und der Prozessdaten-Strukturen
'---------------------------------------------------------------------------------------------------------------
Public Class clsDevice
    Inherits Device_Interface

    ''' <summary>
    ''' The device description this instance was built from; it may be Nothing, in which case no
    ''' parameter or process data instances exist and the variant properties return "" or Nothing.
    ''' </summary>
    Private ReadOnly vDeviceType As clsDeviceType
    Private ReadOnly vGenericDevice As clsGenericDevice
    ''' <summary>
    ''' Position in the description's DeviceVariantCollection; an index outside that array yields no
    ''' variant rather than an exception.
    ''' </summary>
    Private ReadOnly VariantIndex As Integer
    Private ReadOnly vDCI As Device_Comm_Interface
    Private ReadOnly UserRole As eUserRole
    Private vLanguage As String
    Private ReadOnly vMyMaster As clsMyMaster
    Private ReadOnly vStdEventCollection As clsDeviceType.clsEvent()
    Private ReadOnly StdErrorCollection As clsDeviceType.clsErrorType()
    ''' <summary>
    ''' Parameter instances keyed by the IODD variable index, so a lookup by index needs no search.
    ''' </summary>
    Private ReadOnly Variables As New Dictionary(Of Integer, clsInstance)
    ''' <summary>
    ''' PDIn and PDOut are filled together, one entry per ProcessDataCollection entry, so the same
    ''' position in both lists belongs to the same layout and one ActivePDIndex serves both.
    ''' </summary>
    Private ReadOnly PDIn As New List(Of clsInstance)
    Private ReadOnly PDOut As New List(Of clsInstance)
    Private vActivePDIndex As Integer = 0
    Private vMenuCollapseStates As New clsMenuCollapseStates
    ''' <summary>
    ''' Queue.Synchronized wraps the queue so that enqueueing and dequeueing from different threads
    ''' is serialized.
    ''' </summary>
    Private ReadOnly vEventQueue As Queue = Queue.Synchronized(New Queue)

    Public Sub New(ByVal DeviceType As clsDeviceType, ByVal GenericDevice As clsGenericDevice, ByVal VariantIndex As Integer,
                   ByVal DCI As Device_Comm_Interface, ByVal UserRole As eUserRole, ByVal Language As String, ByVal MyMaster As clsMyMaster,
                   ByVal StdEventCollection As clsDeviceType.clsEvent(), ByVal StdErrorCollection As clsDeviceType.clsErrorType())
        vDeviceType = DeviceType
        vGenericDevice = GenericDevice
        Me.VariantIndex = VariantIndex
        vDCI = DCI
        Me.UserRole = UserRole
        vLanguage = Language
        vMyMaster = MyMaster
        ' A Nothing collection becomes an empty array, so GetErrorText can concatenate it and
        ' callers can enumerate it without a null check.
        vStdEventCollection = If(StdEventCollection, {})
        Me.StdErrorCollection = If(StdErrorCollection, {})
        ' Without a description the constructor stops here, leaving Variables, PDIn and PDOut
        ' empty.
        If IsNothing(DeviceType) Then Return
        With DeviceType.ProfileBody.DeviceFunction
            For Each v In .VariableCollection
                ' Assignment through the indexer, unlike Add, lets a later variable with a
                ' duplicate index replace the earlier one instead of throwing.
                Variables(v.index) = New clsInstance(v)
            Next
            If Not IsNothing(.ProcessDataCollection) Then
                For Each pd In .ProcessDataCollection
                    ' Each layout becomes a synthetic variable whose index is left at its default.
                    ' Inputs are marked read-only and outputs write-only, which tells code that
                    ' checks accessRights that outputs cannot be read back.
                    PDIn.Add(New clsInstance(New clsDeviceType.clsVariable With {.id = pd.ProcessDataIn.id, .Name = pd.ProcessDataIn.Name, .Datatype = pd.ProcessDataIn.Datatype, .accessRights = clsIODD.eAccessRights.ro}))
                    PDOut.Add(New clsInstance(New clsDeviceType.clsVariable With {.id = pd.ProcessDataOut.id, .Name = pd.ProcessDataOut.Name, .Datatype = pd.ProcessDataOut.Datatype, .accessRights = clsIODD.eAccessRights.wo}))
                Next
            End If
        End With
    End Sub

    Public Overrides ReadOnly Property DCI() As Device_Comm_Interface
        Get
            Return vDCI
        End Get
    End Property

    Public Overrides ReadOnly Property DeviceType() As clsDeviceType
        Get
            Return vDeviceType
        End Get
    End Property

    Public Overrides ReadOnly Property GenericDevice() As clsGenericDevice
        Get
            Return vGenericDevice
        End Get
    End Property

    Public Overrides Property Language() As String
        Get
            Return vLanguage
        End Get
        Set(ByVal value As String)
            vLanguage = value
        End Set
    End Property

    ''' <summary>
    ''' The process data layout in use; the process data instances follow it.
    ''' </summary>
    Public Overrides Property ActivePDIndex() As Integer
        Get
            Return vActivePDIndex
        End Get
        Set(ByVal value As Integer)
            ' An out-of-range value is ignored and the old one kept. With two layouts, setting 2
            ' or -1 leaves the index unchanged, so PDIn and PDOut can always be indexed with it.
            If value >= 0 And value < PDIn.Count Then vActivePDIndex = value
        End Set
    End Property

    Public Overrides Property MenuCollapseStates() As clsMenuCollapseStates
        Get
            Return vMenuCollapseStates
        End Get
        Set(ByVal value As clsMenuCollapseStates)
            ' Nothing is replaced by a fresh, empty state, so the getter never hands out Nothing.
            vMenuCollapseStates = If(value, New clsMenuCollapseStates)
        End Set
    End Property

    Public Overrides Property PDAccess() As ePDAccess = ePDAccess.Offline
    Public Overrides Property WriteMode() As eWriteMode = eWriteMode.onChangedValue

    Public Overrides ReadOnly Property MyMaster() As clsMyMaster
        Get
            Return vMyMaster
        End Get
    End Property

    Public Overrides ReadOnly Property IODI() As IOLDT_IODI.IO_LinkDataInterface
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property IODI_direct() As IOLDT_IODI.IO_LinkDataInterface
        Get
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property StdEventCollection() As clsDeviceType.clsEvent()
        Get
            Return vStdEventCollection
        End Get
    End Property

    Public Overrides ReadOnly Property EventQueue() As Queue
        Get
            Return vEventQueue
        End Get
    End Property

    Public Overrides ReadOnly Property VariableInstance(ByVal index As Integer) As clsInstance
        Get
            ' ContainsKey avoids a KeyNotFoundException; an index the description does not define
            ' yields Nothing.
            If Variables.ContainsKey(index) Then Return Variables(index)
            Return Nothing
        End Get
    End Property

    Public Overrides ReadOnly Property Instance(ByVal index As Integer, ByVal varType As clsDeviceType.eVarType) As clsInstance
        Get
            ' For the two process data types the index argument is ignored and the active layout's
            ' instance is returned; every other type is looked up by index.
            Select Case varType
                Case clsDeviceType.eVarType.ProcessDataIn : Return ProcessDataInputInstance
                Case clsDeviceType.eVarType.ProcessDataOut : Return ProcessDataOutputInstance
                Case Else : Return VariableInstance(index)
            End Select
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessDataInputInstance() As clsInstance
        Get
            ' Nothing when the description has no process data, or when no description was given
            ' at all.
            If PDIn.Count = 0 Then Return Nothing
            Return PDIn(vActivePDIndex)
        End Get
    End Property

    Public Overrides ReadOnly Property ProcessDataOutputInstance() As clsInstance
        Get
            If PDOut.Count = 0 Then Return Nothing
            Return PDOut(vActivePDIndex)
        End Get
    End Property

    ''' <summary>
    ''' Recomputed on every access, so VariantName and the other variant properties walk the
    ''' collection twice: once for the check and once for the value.
    ''' </summary>
    Private ReadOnly Property DeviceVariant() As clsDeviceType.clsDeviceVariant
        Get
            If IsNothing(vDeviceType) Then Return Nothing
            Dim vs = vDeviceType.ProfileBody.DeviceIdentity.DeviceVariantCollection
            ' Example: with three variants, VariantIndex 3 or -1 gives Nothing.
            If VariantIndex < 0 Or VariantIndex >= vs.Length Then Return Nothing
            Return vs(VariantIndex)
        End Get
    End Property

    Public Overrides ReadOnly Property VariantName() As String
        Get
            If IsNothing(DeviceVariant) Then Return ""
            Return DeviceVariant.Name
        End Get
    End Property

    Public Overrides ReadOnly Property VariantDescription() As String
        Get
            If IsNothing(DeviceVariant) Then Return ""
            Return DeviceVariant.Description
        End Get
    End Property

    Public Overrides ReadOnly Property VariantPicture() As Image
        Get
            If IsNothing(DeviceVariant) Then Return Nothing
            Return DeviceVariant.deviceSymbol
        End Get
    End Property

    Public Overrides ReadOnly Property VariantConnection() As clsDeviceType.clsConnection
        Get
            If IsNothing(vDeviceType) Then Return Nothing
            Return vDeviceType.GetConnection(VariantIndex)
        End Get
    End Property

    Public Overrides Sub Upload()
        ' A new transfer object is created for each call. The eErr result is not passed on; the
        ' outcome is left in each element's State and Err.
        Call New clsUpDownload(vDCI).Upload(Variables.Values)
    End Sub

    Public Overrides Function WriteChanged() As clsUpDownload.eErr
        ' Only parameter instances take part; process data instances are not written here.
        Return New clsUpDownload(vDCI).WriteChanged(Variables.Values)
    End Function

    ''' <summary>
    ''' "0x80hh: name" for an ISDU error (code 0x80, additional code hh) of the device's or the
    ''' standard error types, else the code alone.
    ''' </summary>
    Public Overrides Function GetErrorText(ByVal IOL_ErrorCode As UInteger) As String
        ' The returned text always starts with the full code in hexadecimal, whether or not a name
        ' is found.
        Dim Text As String = "0x" & IOLDT_C.modCommon.HEX4(IOL_ErrorCode)
        ' The device's own error types are searched before the standard ones, so FirstOrDefault
        ' prefers a device-specific name when both define the same pair.
        Dim Types = If(IsNothing(vDeviceType), New clsDeviceType.clsErrorType() {}, vDeviceType.ProfileBody.DeviceFunction.ErrorTypeCollection).Concat(StdErrorCollection)
        ' The high byte is compared with code and the low byte with additionalCode. For 0x8011, an
        ' entry with code 0x80 and additionalCode 0x11 matches.
        Dim E = Types.FirstOrDefault(Function(t) t.code = (IOL_ErrorCode >> 8) And t.additionalCode = (IOL_ErrorCode And &HFF))
        If Not IsNothing(E) Then Text &= ": " & E.Name
        Return Text
    End Function
End Class
