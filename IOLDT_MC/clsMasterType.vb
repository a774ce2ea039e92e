Imports System.Xml.Linq
Imports IOLDT_C.modCommNetProfile
Imports IOLDT_IODI.iIODI

'---------------------------------------------------------------------------------------------------------------
' Mastertyp aus einer Master-Beschreibungsdatei (*-IOLM1.3.xml)
'
' <IOLinkMaster vendorId vendorName deviceId deviceName iolinkRevision standAloneModeSupported vendorLogo devicePicture
'               moduleNameHeader portNameHeader pinNameHeader>
'   <FieldbusInterface type="PROFINET" logo=""><MasterToolCommunication type revision blinkNotSupported IPSettingsNotSupported/></FieldbusInterface>
'   <IOModule name><IOModuleType><IOChannel name pinName physics technology><IOFunction mode modeDetails/>...
'---------------------------------------------------------------------------------------------------------------
Public Class clsMasterType

    ''' <summary>
    ''' Read matches these names case-insensitively. Because TryParse writes the enum's default on
    ''' failure, an unrecognised type text ends up as UART, the first member.
    ''' </summary>
    Public Enum eMasterToolCommunicationType
        UART
        IOLCall
        IOLMasterPassThrough
        SERIAL
    End Enum

    ' A port mode and a mode detail of an IOFunction (IOLINK_OP, SIO_INPUT ...; NORMAL, INVERT ...)
    Public Class cls_iolink_modes
    End Class

    Public Class cls_iolink_modeDetails
    End Class

    ''' <summary>
    ''' The images are loaded from files beside the description; each stays Nothing when its
    ''' attribute is absent.
    ''' </summary>
    Public Class clsDeviceIdentity
        Public vendorName As String = ""
        Public vendorId As Integer = 0
        Public deviceId As Integer = 0
        Public deviceName As String = ""
        Public vendorLogo As Image = Nothing
        Public devicePicture As Image = Nothing
    End Class

    Public Class clsMasterToolCommunication
        ''' <summary>
        ''' The defaults stay in effect when the description has no FieldbusInterface element.
        ''' </summary>
        Public type As eMasterToolCommunicationType = eMasterToolCommunicationType.IOLCall
        Public revision As String = ""
        Public blinkNotSupported As Boolean = False
        Public IPSettingsNotSupported As Boolean = False
    End Class

    Public Class clsFieldbusInterface
        ''' <summary>
        ''' The type stays All when the element is missing or its type text is not an enum name.
        ''' </summary>
        Public type As eFBCommNetProfile = eFBCommNetProfile.All
        Public logo As Image = Nothing
        Public MasterToolCommunication As New clsMasterToolCommunication
    End Class

    ''' <summary>
    ''' What a port is: its IO-Link communication profile and, for technology ports, the technology.
    ''' </summary>
    Public Class clsPhysics
        Public CommNetProfile As eIOLCommNetProfile = eIOLCommNetProfile.IOLink
        Public Technology As String = ""
    End Class

    Public Class clsIOFunction
        Public mode As String = ""
        Public modeDetails As String = ""
    End Class

    Public Class clsIOChannel
        Public name As String = ""
        Public pinName As String = ""
        Public Physics As New clsPhysics
        ''' <summary>
        ''' Only the first IOFunction's mode is used by clsMaster to set the port's configured mode.
        ''' </summary>
        Public IOFunction() As clsIOFunction = {}
    End Class

    Public Class clsIOModuleType
        Public IOChannels() As clsIOChannel = {}
    End Class

    Public Class clsIOModule
        Public name As String = ""
        Public IOModuleType As New clsIOModuleType
    End Class

    Public Structure sModuleChannelIndex
        Dim ModuleIndex As Integer
        Dim ChannelIndex As Integer
    End Structure

    Public DeviceIdentity As New clsDeviceIdentity
    Public IOLINK_Revision As String = ""
    ''' <summary>
    ''' Read sets this False only for the exact text "false"; a missing attribute counts as "true".
    ''' </summary>
    Public StandAloneModeSupported As Boolean = True
    Public FieldbusInterface As New clsFieldbusInterface
    Public moduleNameHeader As String = ""
    Public portNameHeader As String = ""
    Public pinNameHeader As String = ""
    ''' <summary>
    ''' The order of the modules, and of the channels within each, defines the port ids and rows.
    ''' </summary>
    Public IOModules() As clsIOModule = {}
    ''' <summary>
    ''' The description file this type was read from.
    ''' </summary>
    Public FileName As String = ""

    Public Function GetDeviceName() As String
        Return DeviceIdentity.deviceName
    End Function

    ''' <summary>
    ''' Module and channel of port row Row, counting the channels of all modules in order;
    ''' -1, -1 past the last.
    ''' </summary>
    Public Function GetModuleChannelIndex(ByVal Row As Integer) As sModuleChannelIndex
        ' Each module's channel count is subtracted until Row falls inside a module. For example,
        ' with modules of 4 and 2 channels, Row 5 becomes 1 in module 1, giving (1, 1), while Row
        ' 6 passes both modules and returns (-1, -1).
        For m As Integer = 0 To IOModules.Length - 1
            If Row < IOModules(m).IOModuleType.IOChannels.Length Then Return New sModuleChannelIndex With {.ModuleIndex = m, .ChannelIndex = Row}
            Row -= IOModules(m).IOModuleType.IOChannels.Length
        Next
        Return New sModuleChannelIndex With {.ModuleIndex = -1, .ChannelIndex = -1}
    End Function

    ''' <summary>
    ''' Whether a device of this profile may sit on a port of this physics: wireless, safety and
    ''' technology ports and devices go only with their own kind, a V1.0 port takes V1.0 devices only.
    ''' </summary>
    Public Function CheckConnectivity(ByVal Physics As clsPhysics, ByVal IOLCommNetProfile As clsIOLCommNetProfile) As Boolean
        ' A missing port physics or device profile never fits.
        If IsNothing(Physics) Or IsNothing(IOLCommNetProfile) Then Return False
        Dim Port As eIOLCommNetProfile = Physics.CommNetProfile
        Dim Dev As eIOLCommNetProfile = IOLCommNetProfile.CommNetProfile
        ' For wireless and safety, the port and the device must either both have that profile or
        ' both lack it. For example, a wireless device on a wired IO-Link port fails, and so does
        ' a wired device on a wireless port.
        For Each Own In {eIOLCommNetProfile.IOLinkWireless, eIOLCommNetProfile.IOFunctionBlockSafety}
            If (Port = Own) <> (Dev = Own) Then Return False
        Next
        ' Technology ports, both TechnologyInterfaces and ICNP_0405_BRS, accept only a technology
        ' device whose technology text equals the port's.
        If Port = eIOLCommNetProfile.TechnologyInterfaces Or Port = eIOLCommNetProfile.ICNP_0405_BRS Then
            Return Dev = eIOLCommNetProfile.TechnologyInterfaces AndAlso IOLCommNetProfile.TechnologyText = Physics.Technology
        End If
        ' Past the technology-port case, a technology device fits no other port.
        If Dev = eIOLCommNetProfile.TechnologyInterfaces Then Return False
        ' A V1.0 port takes only devices with revision V10; every other remaining combination
        ' fits.
        If Port = eIOLCommNetProfile.Vers_1_0 Then Return IOLCommNetProfile.IOLRevision = eIOLRevision.V10
        Return True
    End Function

    Private Shared Function Attr(ByVal e As XElement, ByVal Name As String, Optional ByVal Def As String = "") As String
        ' A missing element or attribute gives Def; an attribute that is present but empty gives
        ' "".
        If IsNothing(e) OrElse IsNothing(e.Attribute(Name)) Then Return Def
        Return e.Attribute(Name).Value
    End Function

    ''' <summary>
    ''' Reads a master description file; images are looked up beside it. Nothing when the file is
    ''' no master description.
    ''' </summary>
    Public Shared Function Read(ByVal File As String) As clsMasterType
        Dim Root As XElement
        Try
            ' Any failure while reading or parsing the file returns Nothing.
            Root = XDocument.Parse(My.Computer.FileSystem.ReadAllText(File)).Root
        Catch
            Return Nothing
        End Try
        ' Only the local name is compared, so the root is accepted in any XML namespace.
        If Root.Name.LocalName <> "IOLinkMaster" Then Return Nothing
        Dim Folder As String = IOLDT_C.modCommon.GetPathWithSlash(File)
        Dim MT As New clsMasterType With {.FileName = IOLDT_C.modCommon.GetFile(File), .IOLINK_Revision = Attr(Root, "iolinkRevision"),
            .StandAloneModeSupported = Attr(Root, "standAloneModeSupported", "true") <> "false",
            .moduleNameHeader = Attr(Root, "moduleNameHeader"), .portNameHeader = Attr(Root, "portNameHeader"), .pinNameHeader = Attr(Root, "pinNameHeader")}
        With MT.DeviceIdentity
            .vendorName = Attr(Root, "vendorName")
            .vendorId = CInt(Val(IOLDT_C.modCommon.GetVal(Attr(Root, "vendorId"))))
            .deviceId = CInt(Val(IOLDT_C.modCommon.GetVal(Attr(Root, "deviceId"))))
            .deviceName = Attr(Root, "deviceName")
            If Attr(Root, "vendorLogo") <> "" Then .vendorLogo = IOLDT_C.modCommon.LoadImage(Folder & Attr(Root, "vendorLogo"))
            If Attr(Root, "devicePicture") <> "" Then .devicePicture = IOLDT_C.modCommon.LoadImage(Folder & Attr(Root, "devicePicture"))
        End With
        Dim FB As XElement = Root.Elements.FirstOrDefault(Function(x) x.Name.LocalName = "FieldbusInterface")
        Dim FBType As eFBCommNetProfile
        ' The type is matched case-insensitively and defaults to "All" when the element is
        ' missing; text that does not parse leaves the field unchanged.
        If [Enum].TryParse(Attr(FB, "type", "All"), True, FBType) Then MT.FieldbusInterface.type = FBType
        If Attr(FB, "logo") <> "" Then MT.FieldbusInterface.logo = IOLDT_C.modCommon.LoadImage(Folder & Attr(FB, "logo"))
        If Not IsNothing(FB) Then
            Dim MTC As XElement = FB.Elements.FirstOrDefault(Function(x) x.Name.LocalName = "MasterToolCommunication")
            With MT.FieldbusInterface.MasterToolCommunication
                ' A missing MasterToolCommunication element reads as "IOLCall". TryParse writes
                ' straight into the field, so text that does not parse replaces it with the enum's
                ' default.
                [Enum].TryParse(Attr(MTC, "type", "IOLCall"), True, .type)
                .revision = Attr(MTC, "revision")
                ' Both flags are True only for the exact lowercase text "true".
                .blinkNotSupported = Attr(MTC, "blinkNotSupported") = "true"
                .IPSettingsNotSupported = Attr(MTC, "IPSettingsNotSupported") = "true"
            End With
        End If
        ' IOModule and IOChannel are found at any depth below their parent, but IOFunction only as
        ' a direct child of the channel. The physics text goes through Enum.Parse, which throws
        ' for an unknown name; this call is outside the Try, so the exception leaves Read instead
        ' of producing Nothing.
        MT.IOModules = Root.Descendants.Where(Function(x) x.Name.LocalName = "IOModule").Select(Function(m) New clsIOModule With {
            .name = Attr(m, "name"),
            .IOModuleType = New clsIOModuleType With {.IOChannels = m.Descendants.Where(Function(x) x.Name.LocalName = "IOChannel").Select(Function(c) New clsIOChannel With {
                .name = Attr(c, "name"), .pinName = Attr(c, "pinName"),
                .Physics = New clsPhysics With {.CommNetProfile = [Enum].Parse(GetType(eIOLCommNetProfile), Attr(c, "physics", "IOLink"), True), .Technology = Attr(c, "technology")},
                .IOFunction = c.Elements.Where(Function(x) x.Name.LocalName = "IOFunction").Select(Function(f) New clsIOFunction With {
                    .mode = Attr(f, "mode"), .modeDetails = Attr(f, "modeDetails")}).ToArray}).ToArray}}).ToArray
        ' The module and channel arrays are already materialised by ToArray, so the returned type
        ' no longer depends on the XML tree.
        Return MT
    End Function
End Class
