Imports IOLDT_CI
Imports IOLDT_D

'---------------------------------------------------------------------------------------------------------------
' Gerätekommunikation über einen Port des Masters (CI mit fester Port-Id)
'---------------------------------------------------------------------------------------------------------------
Public Class clsDeviceCom
    Inherits Device_Comm_Interface

    Private ReadOnly Port As Master_Interface.clsIOL_Master_Port
    Private ReadOnly MCI As CI
    Private CommRef As String
    Private ReadOnly PortId As UInt32

    Public Sub New(ByVal Port As Master_Interface.clsIOL_Master_Port, ByVal MCI As CI, ByVal CommRef As String, ByVal PortId As Integer)
        Me.Port = Port
        Me.MCI = MCI
        Me.CommRef = CommRef
        Me.PortId = CUInt(PortId)
    End Sub

    ''' <summary>
    ''' The port's state while the master is connected, else Offline.
    ''' </summary>
    Public Overrides Function IOL_GetCommState() As CI.eDeviceConnected
        If IsNothing(MCI) OrElse Not MCI.IOL_IsConnected() Then Return CI.eDeviceConnected.Offline
        Return Port.DeviceConnected
    End Function

    Public Overrides Sub IOL_ReadReq(ByVal Index As Integer, ByVal Subindex As Integer, ByVal Callback As CI.dlg_IOL_Read)
        MCI.IOL_ReadReq(PortId, Index, Subindex, Callback)
    End Sub

    Public Overrides Sub IOL_WriteReq(ByVal Index As Integer, ByVal Subindex As Integer, ByVal Data() As Byte, ByVal Callback As CI.dlg_IOL_Write)
        MCI.IOL_WriteReq(PortId, Index, Subindex, Data, Callback)
    End Sub

    Public Overrides Sub IOL_ReadProcessDataInputsReq(ByVal Callback As CI.dlg_IOL_ProcessData)
        MCI.IOL_ReadProcessDataInputsReq(PortId, Callback)
    End Sub

    Public Overrides Sub IOL_ReadProcessDataOutputsReq(ByVal Callback As CI.dlg_IOL_ProcessData)
        MCI.IOL_ReadProcessDataOutputsReq(PortId, Callback)
    End Sub

    Public Overrides Sub IOL_WriteProcessDataOutputsReq(ByVal Data() As Byte, ByVal Callback As CI.dlg_IOL_Result)
        MCI.IOL_WriteProcessDataOutputsReq(PortId, Data, Callback)
    End Sub

    Public Overrides Sub IOL_SetCommandReq(ByVal Command As CI.eCommand, ByVal Parameter As Integer, ByVal Callback As CI.dlg_IOL_SetCommand)
        MCI.IOL_SetCommandReq(PortId, Command, Parameter, Callback)
    End Sub

    ''' <summary>The port's state changed; an open view of the device hears it.</summary>
    Public Event StateChanged(ByVal CommState As CI.eDeviceConnected)

    ''' <summary>
    ''' Stores the port's state. The master view tells each device Connected when it goes online;
    ''' a wrong device that the master reported for the port stays one.
    ''' </summary>
    Public Overrides Sub CommStateChanged(ByVal CommState As CI.eDeviceConnected)
        If CommState = CI.eDeviceConnected.Connected And Port.DeviceConnected = CI.eDeviceConnected.ConnectedWrongDevice Then CommState = Port.DeviceConnected
        Port.DeviceConnected = CommState
        RaiseEvent StateChanged(CommState)
    End Sub

    Public Overrides Sub AssignNewCommRef(ByVal CommRef As String)
        Me.CommRef = CommRef
    End Sub
End Class
