Imports IOLDT_CI
Imports IOLDT_MC

'---------------------------------------------------------------------------------------------------------------
' Projekt-Master eines Mastertyps: ein Port je Kanal der Module (Id 0..N-1, in der Reihenfolge der Zeilen)
'---------------------------------------------------------------------------------------------------------------
Public Class clsMaster
    Inherits Master_Interface

    Private ReadOnly vMasterType As clsMasterType
    Private ReadOnly vMasterInstanceData As New clsMasterInstanceData
    Private ReadOnly vMCI As CI
    Private ReadOnly vLLI As CI_LLI
    Private ReadOnly Ports As New List(Of clsIOL_Master_Port)
    Private vMasterConfigState As Byte = 0

    ''' <summary>
    ''' The constructor creates one port per IOChannel, walking modules and then channels in file
    ''' order, and the list index is the id. For example, modules with 4 and 2 channels give ids 0
    ''' to 5, and id 4 is the second module's first channel, the same mapping as
    ''' clsMasterType.GetModuleChannelIndex.
    ''' </summary>
    Public Sub New(ByVal MasterType As clsMasterType, ByVal MCI As CI, ByVal LLI As CI_LLI)
        vMasterType = MasterType
        vMCI = MCI
        vLLI = LLI
        For Each m In MasterType.IOModules
            For Each c In m.IOModuleType.IOChannels
                Dim Mode As CI.eConfiguredMode = CI.eConfiguredMode.NC
                ' The mode comes from the first IOFunction's mode text, matched by enum name.
                ' Without an IOFunction the mode stays NC; on a failed parse Enum.TryParse writes
                ' the enum's default value into Mode.
                If c.IOFunction.Length > 0 Then [Enum].TryParse(c.IOFunction(0).mode, Mode)
                Ports.Add(New clsIOL_Master_Port With {.id = Ports.Count, .ModuleName = m.name, .PortName = c.name, .PinName = c.pinName,
                                                       .Physics = c.Physics, .PortMode = Mode})
            Next
        Next
    End Sub

    Public Overrides ReadOnly Property MasterType() As clsMasterType
        Get
            Return vMasterType
        End Get
    End Property

    Public Overrides ReadOnly Property MasterInstanceData() As clsMasterInstanceData
        Get
            Return vMasterInstanceData
        End Get
    End Property

    Public Overrides ReadOnly Property MCI() As CI
        Get
            Return vMCI
        End Get
    End Property

    Public Overrides ReadOnly Property LLI() As CI_LLI
        Get
            Return vLLI
        End Get
    End Property

    Public Overrides Property MasterConfigState() As Byte
        Get
            Return vMasterConfigState
        End Get
        Set(ByVal value As Byte)
            ' The value is pushed into every existing device's MyMaster, since devices copy it
            ' only when they are created.
            vMasterConfigState = value
            For Each P In Ports
                If Not IsNothing(P.Device) Then P.Device.MyMaster.MasterConfigStatus = value
            Next
        End Set
    End Property

    Public Overrides Function GetNbOfPorts() As Integer
        Return Ports.Count
    End Function

    ''' <summary>
    ''' The id and the row index the same list, so IOL_Master_Port and IOL_Master_Port_byRow return
    ''' the same port. An index out of range throws.
    ''' </summary>
    Public Overrides Function IOL_Master_Port(ByVal id As Integer) As clsIOL_Master_Port
        Return Ports(id)
    End Function

    Public Overrides Function IOL_Master_Port_byRow(ByVal row As Integer) As clsIOL_Master_Port
        Return Ports(row)
    End Function
End Class
