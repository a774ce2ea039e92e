Imports IOLDT_IODI.iIODI

'---------------------------------------------------------------------------------------------------------------
' Kommunikationsprofile: IO-Link-Seite (Port/Device) und Feldbus-Seite (Master)
'---------------------------------------------------------------------------------------------------------------
Public Module modCommNetProfile

    ''' <summary>
    ''' Several names share one value (IOLinkWireless and IOLINK_WIRELESS are 1, Vers_1_1 and
    ''' Vers_V1_1 are 7). A Select on either name matches both, and converting such a value to text
    ''' yields only one of its names.
    ''' </summary>
    Public Enum eIOLCommNetProfile
        IOLink = 0
        IOLinkWireless = 1
        IOLINK_WIRELESS = 1
        IOFunctionBlock = 2
        IOFunctionBlockSafety = 3
        TechnologyInterfaces = 4
        Adapter = 5
        Vers_1_0 = 6
        Vers_1_1 = 7
        Vers_V1_1 = 7
        Vers_1_1_2 = 8
        V_1_0_V1_1_EtherNetIP = 9
        ICNP_0405_BRS = 10
    End Enum

    ''' <summary>
    ''' PROFINET, PROFINET_IO and cComNetProfPNIO are all 2, ETHERNET_IP and EtherNetIP are 4, and
    ''' ModbusTCP and Modbus_TCP are 7. All (0) is what Text and Abbr return for any value their
    ''' Select does not list.
    ''' </summary>
    Public Enum eFBCommNetProfile
        All = 0
        USB = 1
        PROFINET = 2
        PROFINET_IO = 2
        cComNetProfPNIO = 2
        PROFIBUS = 3
        ETHERNET_IP = 4
        EtherNetIP = 4
        EtherCAT = 5
        INTERBUS_E = 6
        ModbusTCP = 7
        Modbus_TCP = 7
        DeviceNet = 8
        User1 = 9
    End Enum

    ''' <summary>
    ''' Describes the IO-Link side of a profile. Text and ImageName are worked out from the public
    ''' CommNetProfile field on each read, so changing that field changes both at once.
    ''' </summary>
    Public Class clsIOLCommNetProfile
        Public CommNetProfile As eIOLCommNetProfile
        Public TechnologyText As String
        ''' <summary>
        ''' Stays unknown unless a caller sets it, and for unknown IOLRevTxt returns an empty
        ''' string.
        ''' </summary>
        Public IOLRevision As eIOLRevision = eIOLRevision.unknown

        ''' <summary>
        ''' Technology is only shown by Text, and only for TechnologyInterfaces and ICNP_0405_BRS;
        ''' the other profiles ignore it.
        ''' </summary>
        Public Sub New(ByVal Profile As eIOLCommNetProfile, ByVal Technology As String)
            CommNetProfile = Profile
            TechnologyText = Technology
        End Sub

        Public ReadOnly Property Text() As String
            Get
                ' Values without their own case (IOLink, Vers_1_0, Vers_1_1, Vers_1_1_2) fall to
                ' Case Else and read "IO-Link". The IOLinkWireless case also covers its alias
                ' IOLINK_WIRELESS.
                Select Case CommNetProfile
                    Case eIOLCommNetProfile.IOLinkWireless : Return "IO-Link Wireless"
                    Case eIOLCommNetProfile.IOFunctionBlock : Return "IO-Link Function Block"
                    Case eIOLCommNetProfile.IOFunctionBlockSafety : Return "IO-Link Safety"
                    ' These two profiles show the caller's text, so with the empty Technology that
                    ' MakeImageList passes, Text is empty.
                    Case eIOLCommNetProfile.TechnologyInterfaces, eIOLCommNetProfile.ICNP_0405_BRS : Return TechnologyText
                    Case eIOLCommNetProfile.Adapter : Return "IO-Link Adapter"
                    Case eIOLCommNetProfile.V_1_0_V1_1_EtherNetIP : Return "IO-Link (EtherNet/IP)"
                    Case Else : Return "IO-Link"
                End Select
            End Get
        End Property

        Public ReadOnly Property IOLRevTxt() As String
            Get
                Select Case IOLRevision
                    Case eIOLRevision.V10 : Return "V1.0"
                    Case eIOLRevision.V11 : Return "V1.1"
                    Case Else : Return ""
                End Select
            End Get
        End Property

        ''' <summary>
        ''' The key of the profile's picture in ImageListCNP and ImageListPIC. V_1_0_V1_1_EtherNetIP
        ''' has no case here and maps to "IOLINK", although Text gives it a label of its own.
        ''' </summary>
        Public ReadOnly Property ImageName() As String
            Get
                Select Case CommNetProfile
                    Case eIOLCommNetProfile.IOLinkWireless : Return "IOLINK_WIRELESS"
                    Case eIOLCommNetProfile.IOFunctionBlock : Return "IOLINK_FB"
                    Case eIOLCommNetProfile.IOFunctionBlockSafety : Return "IOLINK_SAFETY"
                    Case eIOLCommNetProfile.TechnologyInterfaces, eIOLCommNetProfile.ICNP_0405_BRS : Return "IOLINK_TI"
                    Case eIOLCommNetProfile.Adapter : Return "IOLINK_ADAPTER"
                    Case Else : Return "IOLINK"
                End Select
            End Get
        End Property
    End Class

    Public Class clsFBCommNetProfile
        Public CommNetProfile As eFBCommNetProfile

        Public Sub New(ByVal Profile As eFBCommNetProfile)
            CommNetProfile = Profile
        End Sub

        Public ReadOnly Property Text() As String
            Get
                ' A case named by one alias covers the others of the same value; for example,
                ' PROFINET also matches PROFINET_IO and cComNetProfPNIO. All and any number
                ' outside the enum land in Case Else.
                Select Case CommNetProfile
                    Case eFBCommNetProfile.USB : Return "USB"
                    Case eFBCommNetProfile.PROFINET : Return "PROFINET"
                    Case eFBCommNetProfile.PROFIBUS : Return "PROFIBUS"
                    Case eFBCommNetProfile.EtherNetIP : Return "EtherNet/IP"
                    Case eFBCommNetProfile.EtherCAT : Return "EtherCAT"
                    Case eFBCommNetProfile.INTERBUS_E : Return "INTERBUS"
                    Case eFBCommNetProfile.ModbusTCP : Return "Modbus TCP"
                    Case eFBCommNetProfile.DeviceNet : Return "DeviceNet"
                    Case eFBCommNetProfile.User1 : Return "User"
                    Case Else : Return "All"
                End Select
            End Get
        End Property

        ''' <summary>
        ''' Two-letter code used to build ImageName. Each listed profile has a distinct code, so no
        ''' two fieldbus profiles share an image key.
        ''' </summary>
        Public ReadOnly Property Abbr() As String
            Get
                Select Case CommNetProfile
                    Case eFBCommNetProfile.USB : Return "US"
                    Case eFBCommNetProfile.PROFINET : Return "PN"
                    Case eFBCommNetProfile.PROFIBUS : Return "PB"
                    Case eFBCommNetProfile.EtherNetIP : Return "EI"
                    Case eFBCommNetProfile.EtherCAT : Return "EC"
                    Case eFBCommNetProfile.INTERBUS_E : Return "IE"
                    Case eFBCommNetProfile.ModbusTCP : Return "MT"
                    Case eFBCommNetProfile.DeviceNet : Return "DN"
                    Case eFBCommNetProfile.User1 : Return "U1"
                    Case Else : Return "AL"
                End Select
            End Get
        End Property

        Public ReadOnly Property ImageName() As String
            Get
                ' For example, EtherCAT gives Abbr "EC" and the key "FB_EC", while All gives
                ' "FB_AL".
                Return "FB_" & Abbr
            End Get
        End Property
    End Class

    ' Bildlisten: ein leeres Platzhalterbild je Schlüssel
    Public ImageListCNP As ImageList = MakeImageList(16)
    ''' <summary>
    ''' Both lists hold the same keys: ImageListCNP at 16 by 16 pixels and ImageListPIC at 64 by 64.
    ''' They are built by MakeImageList when the module is first used.
    ''' </summary>
    Public ImageListPIC As ImageList = MakeImageList(64)

    ''' <summary>
    ''' Builds an image list with one blank bitmap of Size by Size pixels per key. The keys are four
    ''' fixed names plus the ImageName of every profile in both enums, so a lookup by a profile's
    ''' ImageName always finds an entry.
    ''' </summary>
    Private Function MakeImageList(ByVal Size As Integer) As ImageList
        Dim il As New ImageList
        il.ImageSize = New Size(Size, Size)
        il.ColorDepth = ColorDepth.Depth32Bit
        Dim Keys As New List(Of String) From {"IOLINK", "EMPTY", "CATALOG", "NOBITMAP"}
        ' Enum.GetValues returns an entry for every name, aliases included. As a result, the same
        ' key comes up more than once; for example, IOLinkWireless and IOLINK_WIRELESS both give
        ' "IOLINK_WIRELESS".
        For Each p As eIOLCommNetProfile In [Enum].GetValues(GetType(eIOLCommNetProfile))
            ' The empty technology text has no effect here, because ImageName does not read it.
            Keys.Add(New clsIOLCommNetProfile(p, "").ImageName)
        Next
        For Each p As eFBCommNetProfile In [Enum].GetValues(GetType(eFBCommNetProfile))
            Keys.Add(New clsFBCommNetProfile(p).ImageName)
        Next
        ' Distinct keeps one image per key. Without it, the list would hold repeated entries for
        ' aliases and for the many IO-Link profiles that map to the fixed key "IOLINK".
        For Each k As String In Keys.Distinct()
            il.Images.Add(k, New Bitmap(Size, Size))
        Next
        Return il
    End Function
End Module
