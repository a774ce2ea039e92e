'---------------------------------------------------------------------------------------------------------------
' Stand-in for IO-Link master hardware and its devices (stubs/IOLDT_SIM): the simulated masters and devices
' that clsSimLLI and clsSimCI serve, read from IOLDT_SIM.xml next to the program. Nothing goes on a network.
'---------------------------------------------------------------------------------------------------------------
Imports System.Xml.Linq

Public Class clsSimDevice
    Public VendorID As Integer
    Public DeviceID As Integer
    Public RevisionID As Byte = &H11
    Public MinCycleTime As Byte
    Public PDInLength As Integer
    Public PDOutLength As Integer
    Public PDIn() As Byte = {}
    Public Connected As Boolean = True
    ''' <summary>ISDU values by "index.subindex"; subindex 0 is the whole value.</summary>
    Public Store As New Dictionary(Of String, Byte())
    Friend Factory As New Dictionary(Of String, Byte())

    ''' <summary>
    ''' Direct Parameter page 1 (index 0): cycle times, revision, PD descriptors, vendor and device IDs.
    ''' </summary>
    Public Function DirectParameterPage1() As Byte()
        Return {0, 0, MinCycleTime, 1, RevisionID, PDDescriptor(PDInLength), PDDescriptor(PDOutLength),
                CByte(VendorID >> 8 And &HFF), CByte(VendorID And &HFF),
                CByte(DeviceID >> 16 And &HFF), CByte(DeviceID >> 8 And &HFF), CByte(DeviceID And &HFF), 0, 0, 0, 0}
    End Function

    ' Bytes as a PD descriptor: bit 7 set and the count minus one in bits 4-0; no PD gives 0.
    Private Shared Function PDDescriptor(ByVal Bytes As Integer) As Byte
        If Bytes = 0 Then Return 0
        Return CByte(&H80 Or ((Bytes - 1) And &H1F))
    End Function

    ''' <summary>
    ''' The parameters (index 24 and up) as data storage content: index (2 bytes), subindex, length, value.
    ''' </summary>
    Public Function Parameters() As Byte()
        Dim l As New List(Of Byte)
        For Each k In Store.Keys.OrderBy(Function(x) x)
            Dim ix() As String = k.Split("."c)
            If CInt(ix(0)) >= 24 Then
                l.AddRange({CByte(CInt(ix(0)) >> 8), CByte(CInt(ix(0)) And &HFF), CByte(ix(1)), CByte(Store(k).Length)})
                l.AddRange(Store(k))
            End If
        Next
        Return l.ToArray
    End Function

    Public Sub PutParameters(ByVal Data() As Byte)
        Dim i As Integer = 0
        While i + 4 <= Data.Length
            Dim n As Integer = Data(i + 3)
            Store((Data(i) * 256 + Data(i + 1)) & "." & Data(i + 2)) = Data.Skip(i + 4).Take(n).ToArray
            i += 4 + n
        End While
    End Sub
End Class

Public Class clsSimPort
    Public Mode As IOLDT_CI.CI.eConfiguredMode = IOLDT_CI.CI.eConfiguredMode.NC
    Public ModeDetails As Byte = 0
    ''' <summary>The device that the tool configured for the port (0: any).</summary>
    Public ConfiguredVendorID As Integer = 0
    Public ConfiguredDeviceID As Integer = 0
    Public Device As clsSimDevice = Nothing
    Public DI As Boolean = False
    Public PDOut() As Byte = {}
    Public DSContent() As Byte = {}
    Public Operating As Boolean = False

    Public ReadOnly Property IOLink() As Boolean
        Get
            Return Mode = IOLDT_CI.CI.eConfiguredMode.IOLINK_OP Or Mode = IOLDT_CI.CI.eConfiguredMode.IOLINK_PO
        End Get
    End Property

    ''' <summary>
    ''' A device in operation on an IO-Link port.
    ''' </summary>
    Public ReadOnly Property DeviceUp() As Boolean
        Get
            Return IOLink AndAlso Not IsNothing(Device) AndAlso Device.Connected
        End Get
    End Property
End Class

Public Class clsSimMaster
    Public VendorID As Integer
    Public DeviceID As Integer
    Public IPAddress As String = ""
    Public SubnetMask As String = ""
    Public MACAddress As String = ""
    Public NameOfStation As String = ""
    Public SerialNumber As String = ""
    Public RevisionFirmware As String = ""
    Public RevisionIOLStack As String = ""
    Public ConfigState As Byte = 0
    Public BlinkCount As Integer = 0
    Public Ports As New List(Of clsSimPort)
    ''' <summary>The connected tool's CI, Nothing when none is connected.</summary>
    Friend Tool As clsSimCI = Nothing
End Class

Public Class clsSimulation
    Public Const SettingsFile As String = "IOLDT_SIM.xml"
    Private Shared vMasters As List(Of clsSimMaster) = Nothing
    Friend Shared ReadOnly Lock As New Object
    Private Shared Watch As Threading.Timer = Nothing
    Private Shared WatchedFile As String = ""
    Private Shared WatchedText As String = ""

    Private Shared Function Bytes(ByVal Hex As String) As Byte()
        Return Enumerable.Range(0, Hex.Length \ 2).Select(Function(i) Convert.ToByte(Hex.Substring(2 * i, 2), 16)).ToArray
    End Function

    Private Shared Function Attr(ByVal e As XElement, ByVal Name As String, Optional ByVal Def As String = "") As String
        Return If(IsNothing(e.Attribute(Name)), Def, e.Attribute(Name).Value)
    End Function

    ''' <summary>
    ''' The simulated masters, read from the settings file on first use.
    ''' </summary>
    Public Shared ReadOnly Property Masters() As List(Of clsSimMaster)
        Get
            SyncLock Lock
                If IsNothing(vMasters) Then Load(My.Application.Info.DirectoryPath & "\" & SettingsFile)
                Return vMasters
            End SyncLock
        End Get
    End Property

    Public Shared Sub Load(ByVal File As String)
        SyncLock Lock
            vMasters = New List(Of clsSimMaster)
            WatchedFile = File
            If IsNothing(Watch) Then Watch = New Threading.Timer(AddressOf Recheck, Nothing, 500, 500)
            If Not My.Computer.FileSystem.FileExists(File) Then Return
            WatchedText = IO.File.ReadAllText(File)
            For Each m In XDocument.Load(File).Root.Elements("Master")
                Dim SM As New clsSimMaster With {.VendorID = CInt(Attr(m, "vendorId")), .DeviceID = CInt(Attr(m, "deviceId")), .IPAddress = Attr(m, "ip"),
                    .SubnetMask = Attr(m, "mask"), .MACAddress = Attr(m, "mac"), .NameOfStation = Attr(m, "station"), .SerialNumber = Attr(m, "serial"),
                    .RevisionFirmware = Attr(m, "firmware"), .RevisionIOLStack = Attr(m, "stack"), .ConfigState = CByte(Attr(m, "config", "0"))}
                For Each p In m.Elements("Port")
                    Dim SP As New clsSimPort With {.Mode = [Enum].Parse(GetType(IOLDT_CI.CI.eConfiguredMode), Attr(p, "mode", "NC")), .DI = Attr(p, "di") = "true"}
                    Dim d As XElement = p.Element("Device")
                    If Not IsNothing(d) Then
                        SP.Device = New clsSimDevice With {.VendorID = CInt(Attr(d, "vendorId")), .DeviceID = CInt(Attr(d, "deviceId")),
                            .RevisionID = CByte(Attr(d, "revision", "17")), .MinCycleTime = CByte(Attr(d, "minCycleTime", "0")),
                            .PDInLength = CInt(Attr(d, "pdIn", "0")), .PDOutLength = CInt(Attr(d, "pdOut", "0")), .PDIn = Bytes(Attr(d, "pdInValue")),
                            .Connected = Attr(d, "connected") <> "false"}
                        SP.Device.Store("21.0") = Text.Encoding.ASCII.GetBytes(Attr(d, "serial"))
                        For Each v In d.Elements("Parameter")
                            SP.Device.Store(Attr(v, "index") & ".0") = If(IsNothing(v.Attribute("text")), Bytes(Attr(v, "value")), Text.Encoding.UTF8.GetBytes(Attr(v, "text")))
                        Next
                        SP.Device.Factory = New Dictionary(Of String, Byte())(SP.Device.Store)
                        SP.PDOut = New Byte(SP.Device.PDOutLength - 1) {}
                    End If
                    SM.Ports.Add(SP)
                Next
                vMasters.Add(SM)
            Next
        End SyncLock
    End Sub

    ''' <summary>
    ''' The settings file changed while the program runs: each device whose connected attribute
    ''' ("false" or not) differs from its state is pulled out of its port or plugged back in.
    ''' </summary>
    Private Shared Sub Recheck(ByVal State As Object)
        SyncLock Lock
            Try
                If Not My.Computer.FileSystem.FileExists(WatchedFile) Then Return
                Dim Text As String = IO.File.ReadAllText(WatchedFile)
                If Text = WatchedText Then Return
                WatchedText = Text
                For Each m In XDocument.Parse(WatchedText).Root.Elements("Master")
                    Dim SM As clsSimMaster = vMasters.FirstOrDefault(Function(x) x.IPAddress = Attr(m, "ip"))
                    Dim Ports = m.Elements("Port").ToList
                    For i As Integer = 0 To If(IsNothing(SM), 0, Math.Min(Ports.Count, SM.Ports.Count)) - 1
                        Dim d As XElement = Ports(i).Element("Device")
                        If Not IsNothing(d) Then SetDeviceConnected(SM, i, Attr(d, "connected") <> "false")
                    Next
                Next
            Catch ex As Xml.XmlException
                ' a file still being written: read again at its next change
                WatchedText = ""
            End Try
        End SyncLock
    End Sub

    ''' <summary>
    ''' Plugs a device in or pulls it out; the connected tool gets the port event (0x10, device lost
    ''' appears or disappears).
    ''' </summary>
    Public Shared Sub SetDeviceConnected(ByVal Master As clsSimMaster, ByVal Port As Integer, ByVal Connected As Boolean)
        Dim P As clsSimPort = Master.Ports(Port)
        If IsNothing(P.Device) OrElse P.Device.Connected = Connected Then Return
        P.Device.Connected = Connected
        If Not IsNothing(Master.Tool) Then
            Master.Tool.SendEvent(CUInt(Port), New IOLDT_CI.CI.clsEvent With {.EventCode = &H10, .LocalGenerated = True, .Type = IOLDT_CI.CI.eEventType.Error,
                .Mode = If(Connected, IOLDT_CI.CI.eEventMode.disappears, IOLDT_CI.CI.eEventMode.appears)})
        End If
    End Sub
End Class
