Imports IOLDT_CI

'---------------------------------------------------------------------------------------------------------------
' Verbindungsaufbau zu einem Projekt-Master: Verbindung über MCI zur CommRef, Port-Konfiguration zum Master,
' Zustand der Ports lesen; Meldung des Ergebnisses, des Verbindungsverlusts und des Master-Config-State
'---------------------------------------------------------------------------------------------------------------
Public Class clsMasterGoOnline
    Public Delegate Function dlg_msg(ByVal TextId As String, ByVal DefaultText As String) As String
    Public Delegate Sub dlg_SetCursor(ByVal WaitCursor As Boolean)
    Public Delegate Sub dlg_Result(ByVal Result As Master_Interface.eGoOnlineResult)
    Public Delegate Sub dlg_Offline(ByRef err As CI.eError)
    Public Delegate Sub dlg_MCS(ByRef MCS As Byte)

    Private ReadOnly IOLM As Master_Interface
    Private ReadOnly SetCursor As dlg_SetCursor

    Public Sub New(ByVal IOLM As Master_Interface, ByVal Msg As dlg_msg, ByVal SetCursor As dlg_SetCursor)
        Me.IOLM = IOLM
        Me.SetCursor = SetCursor
    End Sub

    ''' <summary>
    ''' Connects; Result gets the outcome, Offline is called when the link drops, MCS gets the master
    ''' config state bytes that the master indicates.
    ''' </summary>
    Public Sub GoOnline(ByVal Result As dlg_Result, ByVal Offline As dlg_Offline, ByVal MCS As dlg_MCS)
        ' With no CI or no CommRef the method reports NoMasterAssigned without registering
        ' handlers or connecting. The cursor is reset first, as it is before every Result call.
        If IsNothing(IOLM.MCI) OrElse IOLM.MasterInstanceData.CommRef = "" Then
            If Not IsNothing(SetCursor) Then SetCursor(False)
            Result(Master_Interface.eGoOnlineResult.NoMasterAssigned)
            Return
        End If
        ' Both handlers are registered before IOL_ConnectReq, so they are in place when the
        ' connection comes up.
        IOLM.MCI.IOL_MCSRegister(Sub(ByRef b As Byte)
                                     If Not IsNothing(MCS) Then MCS(b)
                                 End Sub,
                                 Sub()
                                     ' Offline takes its argument ByRef, so a local is needed; it
                                     ' always reports NotConnected, whatever caused the drop.
                                     Dim err As CI.eError = CI.eError.NotConnected
                                     If Not IsNothing(Offline) Then Offline(err)
                                 End Sub)
        IOLM.MCI.IOL_ConnectReq(IOLM.MasterInstanceData.CommRef, Sub(ByRef err As CI.eError)
                                                                     ' VB does not allow a ByRef parameter inside a
                                                                     ' lambda, so err is copied to a local before the
                                                                     ' thread lambda captures it.
                                                                     Dim e As CI.eError = err
                                                                     ' Connected blocks on one event per request, so it
                                                                     ' runs on its own background thread and the connect
                                                                     ' callback returns at once.
                                                                     Dim t As New Threading.Thread(Sub() Connected(e, Result)) With {.IsBackground = True}
                                                                     t.Start()
                                                                 End Sub)
    End Sub

    ' After the connection: the project's port modes go to the master, then each port's state is read.
    Private Sub Connected(ByVal err As CI.eError, ByVal Result As dlg_Result)
        If err <> CI.eError.NoError Then
            If Not IsNothing(SetCursor) Then SetCursor(False)
            Result(Master_Interface.eGoOnlineResult.ConnectionFailed)
            Return
        End If
        For i As Integer = 0 To IOLM.GetNbOfPorts - 1
            Dim P As Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port(i)
            Dim Done As New Threading.ManualResetEvent(False)
            ' The project's mode and configured IDs are written to the port. The answer's error is
            ' not checked, and a timeout also moves on to reading the state.
            IOLM.MCI.IOL_SetModeReq(CUInt(i), New CI.clsPortMode With {.PortMode = P.PortMode, .PortModeDetails = P.PortModeDetails,
                                                                       .VendorID = P.ConfiguredVendorID, .DeviceID = P.ConfiguredDeviceID},
                                    Sub(port As UInt32, ByRef e As CI.eError) Done.Set())
            Done.WaitOne(IOLDT_D.clsUpDownload.Timeout)
            ' The reset keeps the second wait from returning immediately because of the first Set.
            Done.Reset()
            Dim Answered As Boolean = False
            IOLM.MCI.IOL_GetModeReq(CUInt(i), Sub(port As UInt32, ByRef PM As CI.clsPortMode, ByRef e As CI.eError)
                                                  ' An error answer still counts as answered; it just
                                                  ' leaves the port's DeviceConnected unchanged.
                                                  If e = CI.eError.NoError Then P.DeviceConnected = PM.DeviceConnected
                                                  Answered = True
                                                  Done.Set()
                                              End Sub)
            Done.WaitOne(IOLDT_D.clsUpDownload.Timeout)
            ' The first port that does not answer in time ends the whole run. For example, if port
            ' 3 of 8 is silent, ports 4 to 7 are neither configured nor read, and the result is
            ' CheckMasterConnected.
            If Not Answered Then
                If Not IsNothing(SetCursor) Then SetCursor(False)
                Result(Master_Interface.eGoOnlineResult.CheckMasterConnected)
                Return
            End If
        Next
        If Not IsNothing(SetCursor) Then SetCursor(False)
        Result(Master_Interface.eGoOnlineResult.success)
    End Sub
End Class
