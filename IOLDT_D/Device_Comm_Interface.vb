Imports IOLDT_CI

'---------------------------------------------------------------------------------------------------------------
' Kommunikation eines Geräts über seinen Master-Port; der Port ist fest, die Antworten kommen über die Callbacks
' von CI (Port = Port-Id)
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class Device_Comm_Interface
    Public MustOverride Function IOL_GetCommState() As CI.eDeviceConnected
    Public MustOverride Sub IOL_ReadReq(ByVal Index As Integer, ByVal Subindex As Integer, ByVal Callback As CI.dlg_IOL_Read)
    Public MustOverride Sub IOL_WriteReq(ByVal Index As Integer, ByVal Subindex As Integer, ByVal Data() As Byte, ByVal Callback As CI.dlg_IOL_Write)
    Public MustOverride Sub IOL_ReadProcessDataInputsReq(ByVal Callback As CI.dlg_IOL_ProcessData)
    Public MustOverride Sub IOL_ReadProcessDataOutputsReq(ByVal Callback As CI.dlg_IOL_ProcessData)
    Public MustOverride Sub IOL_WriteProcessDataOutputsReq(ByVal Data() As Byte, ByVal Callback As CI.dlg_IOL_Result)
    Public MustOverride Sub IOL_SetCommandReq(ByVal Command As CI.eCommand, ByVal Parameter As Integer, ByVal Callback As CI.dlg_IOL_SetCommand)
    ''' <summary>The port's connection state as the master reports it.</summary>
    Public MustOverride Sub CommStateChanged(ByVal CommState As CI.eDeviceConnected)
    ''' <summary>The master's connection changed (CommRef is its address).</summary>
    Public MustOverride Sub AssignNewCommRef(ByVal CommRef As String)
End Class
