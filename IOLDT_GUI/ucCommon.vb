' A user control that shows a device's identity, IO-Link revision, physical layer, IODD document
' data, variant pictures and wiring, and sends two commands to the device. open must run first: it
' fills every field on the UI thread and stores the device interface in D. The two button handlers
' then send their requests through D.DCI, with completion routed to callback methods further down.
Imports IOLDT_C
Imports IOLDT_DC

Public Class ucCommon

    Private Class clsTechnologyProfile
        Public Picture As Image = Nothing
        Public Icon As Image = Nothing
    End Class

    ''' <summary>
    ''' Assigned only in open. The click handlers dereference D.DCI, so they rely on open having
    ''' run.
    ''' </summary>
    Private D As IOLDT_D.Device_Interface

    ''' <summary>
    ''' Has the same signature as open, so Invoke can call open again on the thread that owns the
    ''' controls.
    ''' </summary>
    Private Delegate Sub dlg_open(ByRef pD As IOLDT_D.Device_Interface)

    Public Sub open(ByRef pD As IOLDT_D.Device_Interface)
        ' On a worker thread, the call is marshalled to the UI thread and this branch exits. The
        ' real work happens in the re-entered call, where InvokeRequired is False.
        If GBCommands.InvokeRequired = True Then
            Me.GBCommands.Invoke(New dlg_open(AddressOf open), New Object() {pD})
        Else
            D = pD
            With D
                Me.tbVendor.Text = .DeviceType.ProfileBody.DeviceIdentity.vendorName
                Me.tbVendorText.Text = .DeviceType.ProfileBody.DeviceIdentity.VendorText
                Me.tbVendorID.Text = "0x" & HEX4(.DeviceType.ProfileBody.DeviceIdentity.vendorId)
                Me.tbVendorURL.Text = .DeviceType.ProfileBody.DeviceIdentity.VendorUrl
                Me.tbDeviceID.Text = "0x" & HEX6(.DeviceType.ProfileBody.DeviceIdentity.deviceId)
                Me.tbIOLRevision.Text = .DeviceType.IOLCommNetProfile.IOLRevTxt

                ' Only revision V10 hides both group boxes; any other revision value shows them.
                ' The command buttons sit inside this scope, so their visibility set further down
                ' only matters when the groups are shown.
                Select Case .DeviceType.IOLCommNetProfile.IOLRevision      '● Only >= V1.1 Device!
                    Case IOLDT_IODI.iIODI.eIOLRevision.V10
                        GBCommands.Visible = False
                        GBConnection.Visible = False
                    Case Else
                        GBCommands.Visible = True
                        GBConnection.Visible = True
                End Select
                Me.tbBitrate.Text = .DeviceType.CommNetworkProfile.TransportLayer.PhysicalLayer.bitrate
                Me.tbMinCycleTime.Text = .DeviceType.CommNetworkProfile.TransportLayer.PhysicalLayer.minCycleTime
                If .DeviceType.CommNetworkProfile.TransportLayer.PhysicalLayer.sioSupported = True Then
                    Me.tbSIOmode.Text = msg("yes", "yes")
                Else
                    Me.tbSIOmode.Text = msg("no", "no")
                End If
                Me.tbIODD.Text = .DeviceType.UsedIODD
                Me.tbIODDDate.Text = .DeviceType.DocumentInfo.releaseDate
                Me.tbIODDRevision.Text = .DeviceType.DocumentInfo.version
                Me.PBVendor.Image = .DeviceType.ProfileBody.DeviceIdentity.VendorLogo
                Me.tbDevice.Text = .VariantName
                Me.tbDescription.Text = .VariantDescription
                Me.PBDevice.Image = .VariantPicture

                '● connection and Commands
                If IsNothing(.VariantConnection) <> True Then
                    ' Wires 1 to 9 are added in order. Each keeps its own number even if earlier
                    ' wires are skipped. The Else branch blanks the picture, description and grid,
                    ' so nothing from a previously opened device stays visible.
                    Me.PBConnection.Image = .VariantConnection.ConnectionSymbolImg
                    Me.tbConnectionDescription.Text = .VariantConnection.Description
                    Dim wiring As clsDeviceType.clsConnection = .VariantConnection
                    ' Clearing first stops rows from an earlier open call from adding to the new
                    ' wiring list.
                    Me.DGVConnection.Rows.Clear()
                    Me.AddWire(wiring.Wire1, 1)
                    Me.AddWire(wiring.Wire2, 2)
                    Me.AddWire(wiring.Wire3, 3)
                    Me.AddWire(wiring.Wire4, 4)
                    Me.AddWire(wiring.Wire5, 5)
                    Me.AddWire(wiring.Wire6, 6)
                    Me.AddWire(wiring.Wire7, 7)
                    Me.AddWire(wiring.Wire8, 8)
                    Me.AddWire(wiring.Wire9, 9)
                Else
                    Me.PBConnection.Image = Nothing
                    Me.tbConnectionDescription.Text = ""
                    Me.DGVConnection.Rows.Clear()
                End If
                ' The unknown and connected states show the two buttons; any other state hides
                ' them. With no DCI the buttons are not touched.
                If IsNothing(pD.DCI) <> True Then
                    Select Case pD.DCI.IOL_GetCommState()
                        Case IOLDT_CI.CI.eDeviceConnected.unknown, IOLDT_CI.CI.eDeviceConnected.yes             'FFh unknown state
                            Me.cmdOperate.Visible = True
                            Me.cmdDSStore.Visible = True
                        Case Else
                            Me.cmdOperate.Visible = False
                            Me.cmdDSStore.Visible = False
                    End Select
                End If
                Me.PBIOLINK.Image = ImageListPIC.Images(.DeviceType.IOLCommNetProfile.ImageName)
            End With
        End If
    End Sub

    ''' <summary>
    ''' Skips wires whose function is Reserved, so numbering can have gaps. For example, if Wire3 is
    ''' Reserved, the grid shows rows 1, 2, 4. A Reserved colour is shown as an empty cell instead
    ''' of the enum value.
    ''' </summary>
    Private Sub AddWire(ByRef wire As clsDeviceType.clsWire, ByVal nb As Integer)
        If wire.wireFunction <> clsIODD.eWireFunction.Reserved Then
            Me.DGVConnection.Rows.Add()
            ' Each cell write addresses the row at index Rows.Count - 1.
            Me.DGVConnection.Rows(Me.DGVConnection.Rows.Count - 1).Cells("nb").Value = nb.ToString
            Me.DGVConnection.Rows(Me.DGVConnection.Rows.Count - 1).Cells("WireName").Value = wire.Name
            Me.DGVConnection.Rows(Me.DGVConnection.Rows.Count - 1).Cells("func").Value = wire.wireFunction
            If wire.color = clsIODD.eWireColor.Reserved Then
                Me.DGVConnection.Rows(Me.DGVConnection.Rows.Count - 1).Cells("color").Value = ""
            Else
                Me.DGVConnection.Rows(Me.DGVConnection.Rows.Count - 1).Cells("color").Value = wire.color
            End If
        End If
    End Sub

    Private Sub cmdDSStore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDSStore.Click
        ' This one-byte payload is passed to IOL_WriteReq with the arguments 2 and 0. The
        ' request's completion is handed to cmdDSStore_Click1.
        Dim data() As Byte = {&H5}
        'SystemCommandData <- 05h   'FF0A DS store
        Me.D.DCI.IOL_WriteReq(2, 0, data, AddressOf cmdDSStore_Click1)
    End Sub

    ''' <summary>
    ''' Completion callback for the write request. Its parameters (port, index, subindex, IO-Link
    ''' error code, interface error) must match what IOL_WriteReq expects.
    ''' </summary>
    Private Sub cmdDSStore_Click1(ByVal Port As UInt32, ByVal Index As Integer, ByVal subindex As Integer, ByRef IOL_ErrorCode As UShort, ByRef err As IOLDT_CI.CI.eError)

    End Sub


    ''' <summary>
    ''' Sends IOL_CMD_DEVICEOPERATE with argument 0 through the interface stored by open. Completion
    ''' goes to cmdOperate_Click1.
    ''' </summary>
    Private Sub cmdOperate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOperate.Click
        Me.D.DCI.IOL_SetCommandReq(IOLDT_CI.CI.eCommand.IOL_CMD_DEVICEOPERATE, 0, AddressOf cmdOperate_Click1)
    End Sub

    ''' <summary>
    ''' Completion callback for IOL_SetCommandReq. It receives the port and the interface error.
    ''' </summary>
    Private Sub cmdOperate_Click1(ByVal Port As UInt32, ByVal err As IOLDT_CI.CI.eError)

    End Sub
End Class
