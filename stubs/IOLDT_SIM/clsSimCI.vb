'---------------------------------------------------------------------------------------------------------------
' Stand-in for a master vendor's communication driver (stubs/IOLDT_SIM): one tool connection to a simulated
' master. Requests are served in order on the driver's worker thread; ISDU values come from each device's store,
' so what is written is read back. A device's ISDU error comes with eError.NoError and its IO-Link error code.
'---------------------------------------------------------------------------------------------------------------
Imports System.Collections.Concurrent
Imports IOLDT_CI

''' <summary>
''' Post hands each request to one background thread, which drains the BlockingCollection, so
''' callbacks fire on that thread after clsSimulation.Lock is released. A connect claims the
''' simulated master whose IPAddress equals CommRef, unless another instance already holds it, and
''' then reports the master's ConfigState with ToolConnected added. IOL_DisconnectReq and LoseLink
''' both release that claim, but only LoseLink calls the link-lost callback. Port requests go
''' through OnPort, which gives NotConnected or PortError before touching a port; index 0 is read
''' from the direct parameter page and refused for writes. Port 255 reads the process data of all
''' ports, and data storage and command-write events are queued to run after the request's own
''' callback.
''' </summary>
Public Class clsSimCI
    Inherits CI

    ' IO-Link ISDU errors (0x80xx)
    Private Const IndexNotAvailable As UShort = &H8011
    Private Const SubindexNotAvailable As UShort = &H8012
    Private Const AccessDenied As UShort = &H8023
    Private Const ServiceNotAvailable As UShort = &H8020

    Private Master As clsSimMaster = Nothing
    Private EventCallback As dlg_IOL_Event = Nothing
    Private MCSCallback As dlg_IOL_MCS = Nothing
    Private LinkLostCallback As dlg_IOL_LinkLost = Nothing
    Private ReadOnly Queue As New BlockingCollection(Of Action)

    Public Sub New()
        Dim Worker As New Threading.Thread(Sub()
                                                For Each Work In Queue.GetConsumingEnumerable()
                                                    Work()
                                                Next
                                            End Sub) With {.IsBackground = True, .Name = "IOLDT_SIM"}
        Worker.Start()
    End Sub

    Private Sub Post(ByVal Work As Action)
        Queue.Add(Work)
    End Sub

    ''' <summary>
    ''' Runs Work on the connected master's port under the simulation lock; without a connection or
    ''' port it gives NotConnected or PortError.
    ''' </summary>
    Private Function OnPort(ByVal Port As UInt32, ByVal Work As Action(Of clsSimPort)) As eError
        SyncLock clsSimulation.Lock
            If IsNothing(Master) Then Return eError.NotConnected
            If Port >= Master.Ports.Count Then Return eError.PortError
            Work(Master.Ports(CInt(Port)))
            Return eError.NoError
        End SyncLock
    End Function

    Friend Sub SendEvent(ByVal Port As UInt32, ByVal Evt As clsEvent)
        Post(Sub()
                 If Not IsNothing(EventCallback) Then EventCallback(Port, Evt)
             End Sub)
    End Sub

    Friend Sub LoseLink()
        SyncLock clsSimulation.Lock
            If IsNothing(Master) Then Return
            Master.Tool = Nothing
            Master = Nothing
        End SyncLock
        Post(Sub()
                 If Not IsNothing(LinkLostCallback) Then LinkLostCallback()
             End Sub)
    End Sub

    Public Overrides Sub IOL_ConnectReq(ByVal CommRef As String, ByVal Callback As dlg_IOL_Connect)
        Post(Sub()
                 Dim err As eError = eError.NotConnected
                 Dim MCS As Byte
                 SyncLock clsSimulation.Lock
                     Dim M = clsSimulation.Masters.FirstOrDefault(Function(x) x.IPAddress = CommRef)
                     If Not IsNothing(M) AndAlso (IsNothing(M.Tool) OrElse M.Tool Is Me) Then
                         Master = M
                         M.Tool = Me
                         MCS = M.ConfigState Or eMCS.ToolConnected
                         err = eError.NoError
                     End If
                 End SyncLock
                 If Not IsNothing(Callback) Then Callback(err)
                 If err = eError.NoError AndAlso Not IsNothing(MCSCallback) Then MCSCallback(MCS)
             End Sub)
    End Sub

    Public Overrides Sub IOL_DisconnectReq()
        SyncLock clsSimulation.Lock
            If Not IsNothing(Master) Then Master.Tool = Nothing
            Master = Nothing
        End SyncLock
    End Sub

    Public Overrides Function IOL_IsConnected() As Boolean
        Return Not IsNothing(Master)
    End Function

    Public Overrides Sub IOL_EventRegister(ByVal Callback As dlg_IOL_Event)
        EventCallback = Callback
    End Sub

    Public Overrides Sub IOL_MCSRegister(ByVal Callback As dlg_IOL_MCS, ByVal LinkLost As dlg_IOL_LinkLost)
        MCSCallback = Callback
        LinkLostCallback = LinkLost
    End Sub

    Public Overrides Sub IOL_GetModeReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_GetMode)
        Post(Sub()
                 Dim PM As New clsPortMode
                 Dim err As eError = OnPort(Port, Sub(P)
                                                      PM.PortMode = P.Mode
                                                      PM.PortModeDetails = P.ModeDetails
                                                      If P.DeviceUp Then
                                                          PM.DeviceConnected = eDeviceConnected.Connected
                                                          If P.ConfiguredDeviceID <> 0 And (P.ConfiguredVendorID <> P.Device.VendorID Or P.ConfiguredDeviceID <> P.Device.DeviceID) Then
                                                              PM.DeviceConnected = eDeviceConnected.ConnectedWrongDevice
                                                          End If
                                                          PM.VendorID = P.Device.VendorID
                                                          PM.DeviceID = P.Device.DeviceID
                                                          PM.RevisionID = P.Device.RevisionID
                                                          PM.SerialNumber = Text.Encoding.ASCII.GetString(P.Device.Store("21.0"))
                                                          PM.NbOfInputData = P.Device.PDInLength
                                                          PM.NbOfOutputData = P.Device.PDOutLength
                                                      End If
                                                  End Sub)
                 If Not IsNothing(Callback) Then Callback(Port, PM, err)
             End Sub)
    End Sub

    Public Overrides Sub IOL_SetModeReq(ByVal Port As UInt32, ByVal PortMode As clsPortMode, ByVal Callback As dlg_IOL_Result)
        Post(Sub()
                 Dim err As eError = OnPort(Port, Sub(P)
                                                      P.Mode = PortMode.PortMode
                                                      P.ModeDetails = PortMode.PortModeDetails
                                                      P.ConfiguredVendorID = PortMode.VendorID
                                                      P.ConfiguredDeviceID = PortMode.DeviceID
                                                  End Sub)
                 If Not IsNothing(Callback) Then Callback(Port, err)
             End Sub)
    End Sub

    Public Overrides Sub IOL_ReadReq(ByVal Port As UInt32, ByVal Index As Integer, ByVal Subindex As Integer, ByVal Callback As dlg_IOL_Read)
        Post(Sub()
                 Dim Data() As Byte = {}
                 Dim ErrorCode As UShort = 0
                 Dim err As eError = OnPort(Port, Sub(P)
                                                      If Not P.DeviceUp Then ErrorCode = ServiceNotAvailable : Return
                                                      If Index = 0 Then
                                                          Data = P.Device.DirectParameterPage1()
                                                          If Subindex > 16 Then ErrorCode = SubindexNotAvailable : Data = {} : Return
                                                          If Subindex > 0 Then Data = {Data(Subindex - 1)}
                                                      ElseIf P.Device.Store.ContainsKey(Index & "." & Subindex) Then
                                                          Data = P.Device.Store(Index & "." & Subindex)
                                                      ElseIf Subindex > 0 And P.Device.Store.ContainsKey(Index & ".0") Then
                                                          ErrorCode = SubindexNotAvailable
                                                      Else
                                                          ErrorCode = IndexNotAvailable
                                                      End If
                                                  End Sub)
                 If Not IsNothing(Callback) Then Callback(Port, Index, Subindex, Data, ErrorCode, err)
             End Sub)
    End Sub

    ''' <summary>
    ''' Stores the value. Index 0 is read-only; the standard command (index 2) 0x82 restores the
    ''' factory values and 0x05 (ParamDownloadStore) asks for a data storage upload (event 0xFF91).
    ''' </summary>
    Public Overrides Sub IOL_WriteReq(ByVal Port As UInt32, ByVal Index As Integer, ByVal Subindex As Integer, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Write)
        Post(Sub()
                 Dim ErrorCode As UShort = 0
                 Dim UploadRequest As Boolean = False
                 Dim err As eError = OnPort(Port, Sub(P)
                                                      If Not P.DeviceUp Then ErrorCode = ServiceNotAvailable : Return
                                                      If Index = 0 Then ErrorCode = AccessDenied : Return
                                                      If Index = 2 Then
                                                          If Data.Length > 0 AndAlso Data(0) = &H82 Then P.Device.Store = New Dictionary(Of String, Byte())(P.Device.Factory)
                                                          UploadRequest = Data.Length > 0 AndAlso Data(0) = &H5
                                                          Return
                                                      End If
                                                      P.Device.Store(Index & "." & Subindex) = CType(Data.Clone, Byte())
                                                  End Sub)
                 If Not IsNothing(Callback) Then Callback(Port, Index, Subindex, ErrorCode, err)
                 If UploadRequest Then
                     SendEvent(Port, New clsEvent With {.EventCode = &HFF91, .Type = eEventType.Notification, .Mode = eEventMode.single_shot,
                                                         .Instance = eEventInstance.Application, .PDValid = True})
                 End If
             End Sub)
    End Sub

    ''' <summary>
    ''' The process data of Port, or of every port (indexed by port id) for Port 255.
    ''' </summary>
    Private Sub ReadPD(ByVal Port As UInt32, ByVal Inputs As Boolean, ByVal Callback As dlg_IOL_ProcessData)
        Post(Sub()
                 Dim PD As New List(Of clsProcessData)
                 Dim err As eError = eError.NoError
                 SyncLock clsSimulation.Lock
                     If IsNothing(Master) Then
                         err = eError.NotConnected
                     ElseIf Port <> 255 And Port >= Master.Ports.Count Then
                         err = eError.PortError
                     Else
                         For i As Integer = 0 To Master.Ports.Count - 1
                             If Port <> 255 And i <> Port Then Continue For
                             Dim P As clsSimPort = Master.Ports(i)
                             Dim d As New clsProcessData With {.Port = CUInt(i)}
                             If Inputs And P.DeviceUp Then
                                 d.data = CType(P.Device.PDIn.Clone, Byte())
                                 d.PDvalid = True
                             ElseIf Inputs And Not P.IOLink And P.Mode <> eConfiguredMode.NC Then
                                 ' an SIO port's pin: the input, or the output's value on an output
                                 d.data = {If(If(P.Mode = eConfiguredMode.SIO_OUTPUT, P.PDOut.FirstOrDefault() > 0, P.DI), CByte(1), CByte(0))}
                                 d.PDvalid = True
                             ElseIf Not Inputs Then
                                 d.data = CType(P.PDOut.Clone, Byte())
                                 d.PDvalid = P.DeviceUp Or P.Mode = eConfiguredMode.SIO_OUTPUT
                             End If
                             PD.Add(d)
                         Next
                     End If
                 End SyncLock
                 Dim Result() As clsProcessData = PD.ToArray
                 If Not IsNothing(Callback) Then Callback(Result, err)
             End Sub)
    End Sub

    Public Overrides Sub IOL_ReadProcessDataInputsReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_ProcessData)
        ReadPD(Port, True, Callback)
    End Sub

    Public Overrides Sub IOL_ReadProcessDataOutputsReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_ProcessData)
        ReadPD(Port, False, Callback)
    End Sub

    Public Overrides Sub IOL_WriteProcessDataOutputsReq(ByVal Port As UInt32, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Result)
        Post(Sub()
                 Dim err As eError = OnPort(Port, Sub(P) P.PDOut = CType(Data.Clone, Byte()))
                 If Not IsNothing(Callback) Then Callback(Port, err)
             End Sub)
    End Sub

    Public Overrides Sub IOL_DSContentGetReq(ByVal Port As UInt32, ByVal Callback As dlg_IOL_DSContent)
        Post(Sub()
                 Dim Data() As Byte = {}
                 Dim err As eError = OnPort(Port, Sub(P) Data = CType(P.DSContent.Clone, Byte()))
                 If Not IsNothing(Callback) Then Callback(Port, Data, err)
             End Sub)
    End Sub

    Public Overrides Sub IOL_DSContentSetReq(ByVal Port As UInt32, ByVal Data() As Byte, ByVal Callback As dlg_IOL_Result)
        Post(Sub()
                 Dim err As eError = OnPort(Port, Sub(P) P.DSContent = CType(Data.Clone, Byte()))
                 If Not IsNothing(Callback) Then Callback(Port, err)
             End Sub)
    End Sub

    ''' <summary>
    ''' Upload copies the device's parameters into the data storage (events 0x33 pending, 0x2B started,
    ''' 0x2C finished), download writes them back (0x32, 0x28, 0x29), clear empties it.
    ''' </summary>
    Public Overrides Sub IOL_DSCommandReq(ByVal Port As UInt32, ByVal Command As eDSCommand, ByVal Callback As dlg_IOL_Result)
        Post(Sub()
                 Dim Up As Boolean = Command = eDSCommand.UpLoad
                 Dim NoDevice As Boolean = False
                 Dim err As eError = OnPort(Port, Sub(P)
                                                      If Command = eDSCommand.Clear Then
                                                          P.DSContent = {}
                                                      ElseIf Not P.DeviceUp Then
                                                          NoDevice = True
                                                      ElseIf Up Then
                                                          P.DSContent = P.Device.Parameters()
                                                      Else
                                                          P.Device.PutParameters(P.DSContent)
                                                      End If
                                                  End Sub)
                 If NoDevice Then err = eError.PortError
                 If Not IsNothing(Callback) Then Callback(Port, err)
                 If err = eError.NoError And Command <> eDSCommand.Clear Then
                     For Each Code As UShort In If(Up, {&H33US, &H2BUS, &H2CUS}, {&H32US, &H28US, &H29US})
                         SendEvent(Port, New clsEvent With {.EventCode = Code, .LocalGenerated = True, .Type = eEventType.Notification, .Mode = eEventMode.single_shot})
                     Next
                 End If
             End Sub)
    End Sub

    Public Overrides Sub IOL_SetCommandReq(ByVal Port As UInt32, ByVal Command As eCommand, ByVal Parameter As Integer, ByVal Callback As dlg_IOL_SetCommand)
        Post(Sub()
                 Dim err As eError = OnPort(Port, Sub(P) P.Operating = (Command = eCommand.IOL_CMD_DEVICEOPERATE))
                 If Not IsNothing(Callback) Then Callback(Port, err)
             End Sub)
    End Sub
End Class
