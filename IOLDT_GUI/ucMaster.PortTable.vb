' Implements the port table of the master control: a grid of ports with context menus for choosing
' a port mode, deleting or importing a device, and drag-and-drop of catalog nodes onto a port.
' Each handler writes into the port object returned by IOLM.IOL_Master_Port_byRow for the affected
' row, then rebuilds and refreshes the view with InitConfig, DisplayControl and
' DGV_Ports_SelectionChanged, and reports through GUI_Device_Changed. The mouseLocation field is
' shared by the context-menu handlers to find the row. The doNothing flag is raised while the
' details panel is being filled.
Option Explicit On

Imports IOLDT_C
Imports IOLDT_CI
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_M

Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl


    ''' <summary>
    ''' Looks up a mode-detail value in a table of name/label pairs. With toText True it maps a name
    ''' to its label, and with False it maps a label back to its name. For example, "DIAG" with True
    ''' gives "diag", and "inv" with False gives "INVERT". The first matching pair wins, and a value
    ''' not in the table gives "".
    ''' </summary>
    Private Function GetModeDetailsText(ByVal modeDetail As String, ByVal toText As Boolean) As String
        ' Even indexes hold names and odd indexes hold labels. NORMAL has an empty label, so a
        ' reverse lookup of "" returns "NORMAL". P and N map to themselves.
        Dim portModeText As String() = New String() {"NORMAL", "", _
                                                     "INVERT", "inv", _
                                                     "DIAG", "diag", _
                                                     "P", "P", _
                                                     "N", "N"}
        Dim i As Integer
        ' Steps by 2 so that i always points at a name and i + 1 at its label.
        For i = 0 To portModeText.Length - 1 Step 2
            If toText Then
                If portModeText(i) = modeDetail Then
                    Return portModeText(i + 1)
                End If
            Else
                If portModeText(i + 1) = modeDetail Then
                    Return portModeText(i)
                End If
            End If
        Next i
        Return ""
    End Function

    ''' <summary>
    ''' Appends one menu item to CMS_Mode_Array and to the mode context menu, and wires its Click to
    ''' CMS_Mode_Array_Click. The array must already be allocated before the first call, because
    ''' reading Length on Nothing throws.
    ''' </summary>
    Private Sub Insert_Element_CMS_Mode_Array(ByVal text As String)
        ' In VB, ReDim takes the upper bound, so passing the current Length grows the array by
        ' exactly one and keeps the existing items. For example, 3 items become 4, and the new
        ' item sits at index 3.
        ReDim Preserve CMS_Mode_Array(CMS_Mode_Array.Length)
        CMS_Mode_Array(CMS_Mode_Array.Length - 1) = New System.Windows.Forms.ToolStripMenuItem
        ' The name carries the item's index, so each item added gets a distinct name.
        CMS_Mode_Array(CMS_Mode_Array.Length - 1).Name = "CMS_Mode_Array_" & (CMS_Mode_Array.Length - 1).ToString
        CMS_Mode_Array(CMS_Mode_Array.Length - 1).Text = text
        AddHandler CMS_Mode_Array(CMS_Mode_Array.Length - 1).Click, AddressOf CMS_Mode_Array_Click
        Me.CMS_DGV_Ports_Mode.Items.Add(CMS_Mode_Array(CMS_Mode_Array.Length - 1))

    End Sub

    ''' <summary>
    ''' Applies the mode chosen from the context menu to the port in SelectedRow. The menu text is
    ''' either "mode" or "mode, detail".
    ''' </summary>
    Private Sub CMS_Mode_Array_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim mnu As System.Windows.Forms.ToolStripMenuItem = DirectCast(sender, System.Windows.Forms.ToolStripMenuItem)
        Dim mode As String
        Dim modeDetail As String
        ' InStr is 1-based. For "X, inv", pos is 2, so Mid$(…, 1, 1) gives "X" and Mid$(…, 4)
        ' gives "inv". The +2 skips both the comma and the following space.
        Dim pos As Integer = InStr(mnu.Text, ",")
        If pos > 0 Then
            mode = GetModeText(Mid$(mnu.Text, 1, pos - 1), False)
            modeDetail = GetModeDetailsText(Mid$(mnu.Text, pos + 2), False)
        Else
            mode = GetModeText(mnu.Text, False)
            modeDetail = ""
        End If

        ' Enum.Parse throws an ArgumentException if the converted mode text is not a member name
        ' of eConfiguredMode.
        IOLM.IOL_Master_Port_byRow(SelectedRow).PortMode = CType(System.Enum.Parse(GetType(IOLDT_CI.CI.eConfiguredMode), mode), CI.eConfiguredMode)
        ' IOLINK, or a menu entry without a detail part, stores detail 0. Otherwise the detail
        ' name is parsed as an eModeDetails member and stored as its numeric value in a Byte.
        If mode = CI.eConfiguredMode.IOLINK.ToString Or (modeDetail = "") Then
            IOLM.IOL_Master_Port_byRow(SelectedRow).PortModeDetails = 0
        Else
            IOLM.IOL_Master_Port_byRow(SelectedRow).PortModeDetails = CType(CInt(System.Enum.Parse(GetType(IOLDT_CI.CI.eModeDetails), modeDetail)), Byte)
        End If
        ' Modes not listed in either case skip both resets and InitConfig, and only the mode and
        ' detail fields set above change.
        Select Case CType(System.Enum.Parse(GetType(CI.eConfiguredMode), mode), CI.eConfiguredMode)
            ' These modes take no IO-Link device, so the device object and its whole configured
            ' identity, data storage and process-data settings are reset before the configuration
            ' is rebuilt.
            Case CI.eConfiguredMode.DEACTIVATED, CI.eConfiguredMode.DIGITAL_INPUT_PNP, CI.eConfiguredMode.DIGITAL_OUTPUT_PNP, CI.eConfiguredMode.DIGITAL_OUTPUT_NPN
                IOLM.IOL_Master_Port_byRow(SelectedRow).Device = Nothing
                IOLM.IOL_Master_Port_byRow(SelectedRow).ConfiguredDeviceID = 0
                IOLM.IOL_Master_Port_byRow(SelectedRow).ConfiguredRevisionID = IOLDT_IODI.iIODI.eIOLRevision.V1_1
                IOLM.IOL_Master_Port_byRow(SelectedRow).ConfiguredSerialNumber = ""
                IOLM.IOL_Master_Port_byRow(SelectedRow).ConfiguredVendorID = 0
                IOLM.IOL_Master_Port_byRow(SelectedRow).DSconfigure = CI.eDSConfigure.UNVALIDATED
                IOLM.IOL_Master_Port_byRow(SelectedRow).InspectionLevel = 0
                IOLM.IOL_Master_Port_byRow(SelectedRow).DSdata = ""
                IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfInputData = 0
                IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfOutputData = 0
                IOLM.IOL_Master_Port_byRow(SelectedRow).SelectedVariantIndex = 0
                InitConfig()
            ' For these modes, process-data lengths of 0 are replaced by 32. Lengths that are
            ' already set are kept.
            Case CI.eConfiguredMode.IOLINK, CI.eConfiguredMode.DIGITAL_INPUT_NPN, CI.eConfiguredMode.SM_DO
                If IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfInputData = 0 Then
                    IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfInputData = 32
                End If
                If IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfOutputData = 0 Then
                    IOLM.IOL_Master_Port_byRow(SelectedRow).NbOfOutputData = 32
                End If
                InitConfig()
        End Select
        ' Writes the display texts back into the grid row, then re-runs the selection handler so
        ' the details panel matches the new port state.
        DGV_Ports.Rows(SelectedRow).Cells("p_Mode").Value = GetModeText(mode, True)
        DGV_Ports.Rows(SelectedRow).Cells("p_ModeDetails").Value = GetModeDetailsText(modeDetail, True)
        DisplayControl()
        DGV_Ports_SelectionChanged(Nothing, Nothing)

        GUI_Device_Changed.Invoke()
    End Sub

    '-----------------------------------------------------------------------------
    '			DGV_Ports and CMS_DGV_Ports
    '-----------------------------------------------------------------------------

    Private Sub DGV_Ports_CellMouseEnter(ByVal sender As Object, ByVal location As DataGridViewCellEventArgs) Handles DGV_Ports.CellMouseEnter
        ' Records the last cell under the mouse. The device context-menu handlers read its
        ' RowIndex to know which port they act on.
        mouseLocation = location
    End Sub

    Private Sub CMS_DGV_Ports_Device_Delete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_DGV_Ports_Device_Delete.Click
        Dim row As Integer
        row = mouseLocation.RowIndex
        Me.Delete(row, False)
    End Sub


    Private Sub CMS_DGV_Ports_Device_ImportIODD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMS_DGV_Ports_Device_ImportIODD.Click
        Dim row As Integer
        Dim portConfig As Master_Interface.clsIOL_Master_Port
        Dim objCheckIOLConfig As clsCheckIOLConfig
        row = mouseLocation.RowIndex
        ' The import delegate is optional. If it is not set, nothing is imported and the
        ' configuration is not rebuilt.
        If IsNothing(dlgImportIODD) Then Return

        portConfig = IOLM.IOL_Master_Port_byRow(row)
        ' Passes the port's configured vendor, device and revision IDs to the import delegate.
        dlgImportIODD.Invoke(portConfig.ConfiguredVendorID, portConfig.ConfiguredDeviceID, portConfig.ConfiguredRevisionID)

        objCheckIOLConfig = New clsCheckIOLConfig
        ' The same port object is passed as both of the first two arguments, along with the row,
        ' the master and the catalog. InitConfig then rebuilds the grid from the updated port.
        objCheckIOLConfig.TakeOver(portConfig, portConfig, row, IOLM, DCtg_BL)

        InitConfig()
    End Sub

    Private Sub CMS_DGV_Ports_Device_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CMS_DGV_Ports_Device.Opening
        Dim row As Integer
        row = mouseLocation.RowIndex
        ' Shows the IODD import entry only when the add-in flag test shares at least one bit and
        ' the device cell text contains the localized "unknown" text.
        If (Custom.AddIn.C8() And Custom.AddIn.CustomV5) > 0 Then
            If Not IsNothing(Me.DGV_Ports.Rows(row).Cells("p_Device").Value) Then
                Dim deviceName As String
                deviceName = Me.DGV_Ports.Rows(row).Cells("p_Device").Value.ToString
                If InStr(deviceName, msg("Unknown", "unknown")) > 0 Then
                    Me.CMS_DGV_Ports_Device_ImportIODD.Visible = True
                    Return
                End If
            End If
        End If
        ' Every path except the one that returns early above ends here, so the entry is hidden by
        ' default.
        Me.CMS_DGV_Ports_Device_ImportIODD.Visible = False
    End Sub



    Private Sub DGV_Ports_KeyDown(ByVal Sender As Object, ByVal e As KeyEventArgs) Handles DGV_Ports.KeyDown
        Dim ctrl As Boolean
        Dim key As Keys
        Dim row As Integer
        key = e.KeyCode
        ' When Shift is held, Delete skips the confirmation dialog in Delete.
        ctrl = e.Shift
        Select Case key
            Case Keys.Delete
                ' Acts on the row of the first selected cell.
                row = DGV_Ports.SelectedCells.Item(0).RowIndex
                Me.Delete(row, ctrl)
        End Select
    End Sub


    ''' <summary>
    ''' Removes the device from a port after its guard checks. A port with an empty DeviceName is
    ''' left alone. A port with a nonzero inspection level is refused, with a message, when the
    ''' configuration is fixed or the master is uninitialized or initializing. Unless ctrl is True,
    ''' the user must confirm before DeleteIOLFromMaster runs.
    ''' </summary>
    Private Sub Delete(ByVal row As Integer, ByVal ctrl As Boolean)
        If IOLM.IOL_Master_Port_byRow(row).DeviceName = "" Then Return
        If vFixedConfiguration And (IOLM.IOL_Master_Port_byRow(row).InspectionLevel <> 0) Then
            MsgBox(msg("ConfigNotAllowed", "It's not allowed to change the configuration here"), MsgBoxStyle.Exclamation, cTitel)
            Return
        End If
        ' MasterConfigState is a bit field. ANDing it with the OR of both flags is nonzero if
        ' either flag is set.
        If (IOLM.MasterConfigState And (master.NotInitialized Or master.InitializationInProgress)) > 0 And (IOLM.IOL_Master_Port_byRow(row).InspectionLevel <> 0) Then
            MsgBox(msg("ConfigNotAllowed", "It's not allowed to change the configuration here"), MsgBoxStyle.Exclamation, cTitel)
            Return
        End If
        If Not ctrl Then
            Dim answer As MsgBoxResult = MsgBox(msg("DeleteDeviceFromPort", "Do you want to delete the device") & " '" & IOLM.IOL_Master_Port_byRow(row).DeviceName & "' ?", MsgBoxStyle.YesNo, cTitel)
            If answer = MsgBoxResult.No Then
                Return
            End If
        End If
        Me.DeleteIOLFromMaster(row)
    End Sub


    ''' <summary>
    ''' Accepts a drag only for catalog tree nodes whose name starts with "D_", dropped on a row
    ''' whose port is in an IO-Link mode while the master is not connected. The guards are the same
    ''' as in Delete, plus a connectivity check between the port's physics and the device's
    ''' communication profile. Only the outer Else sets None for data that is not a TreeNode. Other
    ''' failed checks return without assigning Effect.
    ''' </summary>
    Private Sub DGV_Ports_DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles DGV_Ports.DragOver
        If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode")) Then
            Dim DeviceNode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
            If Mid$(DeviceNode.Name, 1, 2) = "D_" Then
                If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False)) Then
                    Dim cGrid As DataGridView = sender
                    ' The drag coordinates are in screen space, so they are converted to grid
                    ' client coordinates before the hit test.
                    Dim p As Point = cGrid.PointToClient(New Point(e.X, e.Y))
                    Dim ht As DataGridView.HitTestInfo = DGV_Ports.HitTest(p.X, p.Y)
                    ' HitTest reports RowIndex -1 when the point is not over a data row, such as
                    ' the header or empty space.
                    If (ht.RowIndex > -1) Then
                        If (isIOLINK(IOLM.IOL_Master_Port_byRow(ht.RowIndex).PortMode)) And (Not IOLM.MCI.IOL_IsConnected) Then
                            If (vFixedConfiguration And (IOLM.IOL_Master_Port_byRow(ht.RowIndex).InspectionLevel <> 0)) Then
                                e.Effect = DragDropEffects.None
                                Return
                            End If
                            If (IOLM.MasterConfigState And (master.NotInitialized Or master.InitializationInProgress)) > 0 And (IOLM.IOL_Master_Port_byRow(ht.RowIndex).InspectionLevel <> 0) Then
                                e.Effect = DragDropEffects.None
                                Return
                            End If
                            Dim deviceType As clsDeviceType
                            deviceType = DCtg_BL.DeviceType(DeviceNode.Name, True)
                            ' If the port's physics cannot carry the device's profile, Copy is not
                            ' granted.
                            If Not IOLM.MasterType.CheckConnectivity(IOLM.IOL_Master_Port_byRow(ht.RowIndex).Physics, deviceType.IOLCommNetProfile) Then Return
                            e.Effect = DragDropEffects.Copy
                            Return
                        End If
                    End If
                End If
            End If
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Lists the four modes that count as IO-Link. Both DragOver and the details panel rely on this
    ''' set.
    ''' </summary>
    Private Function isIOLINK(ByVal PortMode As CI.eConfiguredMode) As Boolean
        Select Case PortMode
            Case CI.eConfiguredMode.IOLINK, CI.eConfiguredMode.SM_DI, CI.eConfiguredMode.SM_DO, CI.eConfiguredMode.IOLINK_FALLBACK
                Return True
            Case Else
                Return False
        End Select
    End Function

    ''' <summary>
    ''' Attaches the dropped catalog device to the port under the drop point. The project is marked
    ''' changed as soon as the node is a device node, before the row is hit-tested.
    ''' </summary>
    Private Sub DGV_Ports_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles DGV_Ports.DragDrop
        Dim DeviceNode As TreeNode = e.Data.GetData("System.Windows.Forms.TreeNode")
        If Mid$(DeviceNode.Name, 1, 2) = "D_" Then
            vProject.Changed = True
            If (e.Data.GetDataPresent("System.Windows.Forms.TreeNode", False)) Then
                Dim cGrid As DataGridView = sender
                Dim p As Point = cGrid.PointToClient(New Point(e.X, e.Y))
                Dim ht As DataGridView.HitTestInfo = DGV_Ports.HitTest(p.X, p.Y)
                If (ht.RowIndex > -1) Then
                    Dim answer As MsgBoxResult
                    ' If a device is already attached, the user must confirm. Then every identity
                    ' and data-storage field of the old device is cleared, so nothing from it
                    ' survives.
                    If Not IsNothing(IOLM.IOL_Master_Port_byRow(ht.RowIndex).Device) Then
                        answer = MsgBox(msg("ChangePort1", "If you change port configuration all data of device") & " '" & IOLM.IOL_Master_Port_byRow(ht.RowIndex).DeviceName & "' " & msg("ChangePort2", "will be deleted!" & vbCrLf & "Do you want to continue?"), MsgBoxStyle.YesNo, cTitel)
                        If answer = MsgBoxResult.No Then Return
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).Device = Nothing
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).ProductId = ""
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).SerialNumber = ""
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).UniqueId = 0
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).SelectedVariantIndex = 0
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).DeviceConnected = CI.eDeviceConnected.NO_DEVICE_CONNECTED
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredDeviceID = 0
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredSerialNumber = ""
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredVendorID = 0
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).DSdata = ""
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).DSstate = CI.eDSState.IDLE_1_1
                    End If
                    Cursor = Cursors.WaitCursor
                    Dim deviceType As clsDeviceType = DCtg_BL.DeviceType(DeviceNode.Name, False)
                    Dim gGrid As ucCatalog_clsNodeKey = New ucCatalog_clsNodeKey
                    ' The variant index is decoded from the node name, and it selects the product
                    ' ID and the device variant below.
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).SelectedVariantIndex = gGrid.GetCodesFromNode(DeviceNode.Name).VariantIndex

                    Dim myMaster As New Device_Interface.clsMyMaster(IOLM.MasterInstanceData.ProjectId,
                                                          "",
                                                          IOLM.MasterType.GetDeviceName,
                                                          IOLM.IOL_Master_Port_byRow(ht.RowIndex).PortName,
                                                          IOLM.IOL_Master_Port_byRow(ht.RowIndex).PinName,
                                                          IOLM.IOL_Master_Port_byRow(ht.RowIndex).id
                                                          )
                    Dim fDevice_Comm_Interface As Device_Comm_Interface
                    Dim clsDeviceCom As clsDeviceCom
                    ' The communication object is bound to this port, the master communication
                    ' interface, the master's communication reference and the port id. It is
                    ' handed to the new device through the interface type.
                    clsDeviceCom = New clsDeviceCom(IOLM.IOL_Master_Port_byRow(ht.RowIndex), IOLM.MCI, IOLM.MasterInstanceData.CommRef, IOLM.IOL_Master_Port_byRow(ht.RowIndex).id)
                    fDevice_Comm_Interface = clsDeviceCom
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).Device = New clsDevice(deviceType, Nothing, IOLM.IOL_Master_Port_byRow(ht.RowIndex).SelectedVariantIndex, fDevice_Comm_Interface, vUserRole, vLanguage, myMaster,
                                                     DCtg_BL.StdEventCollection, DCtg_BL.StdErrorCollection)
                    Cursor = Cursors.Default
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).DSdata = ""
                    ' The configured identity is copied from the catalog type: revision from its
                    ' communication profile, device and vendor IDs from its identity, and product
                    ' ID from the variant at the selected index.
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredRevisionID = deviceType.IOLCommNetProfile.IOLRevision
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredSerialNumber = ""
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).DSstate = CI.eDSState.IDLE_1_1
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).ProductId = deviceType.ProfileBody.DeviceIdentity.DeviceVariantCollection(IOLM.IOL_Master_Port_byRow(ht.RowIndex).SelectedVariantIndex).productId
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredDeviceID = deviceType.ProfileBody.DeviceIdentity.deviceId
                    IOLM.IOL_Master_Port_byRow(ht.RowIndex).ConfiguredVendorID = deviceType.ProfileBody.DeviceIdentity.vendorId
                    ' The inspection level is set to 1 only when the configuration is not fixed
                    ' and the master is neither uninitialized nor initializing. Otherwise the
                    ' previous level stays.
                    If Not (vFixedConfiguration Or (IOLM.MasterConfigState And (master.NotInitialized Or master.InitializationInProgress)) > 0) Then
                        IOLM.IOL_Master_Port_byRow(ht.RowIndex).InspectionLevel = 1
                    End If

                    InitConfig()
                    DisplayControl()
                    DGV_Ports_SelectionChanged(Nothing, Nothing)

                    GUI_Device_Changed.Invoke()
                End If
            End If
        End If
    End Sub

    Private Sub DGV_Ports_CellContentClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV_Ports.CellContentClick
        ' Only the p_Out column reacts, only while the master is connected, and only for digital
        ' output modes. Any other click is ignored.
        If e.ColumnIndex = DGV_Ports.Columns.Item("p_Out").Index Then

            If Not IOLM.MCI.IOL_IsConnected() Then
            Else
                Select Case IOLM.IOL_Master_Port_byRow(e.RowIndex).PortMode
                    Case CI.eConfiguredMode.DIGITAL_OUTPUT_PNP, CI.eConfiguredMode.DIGITAL_OUTPUT_NPN
                        Dim pdOutVal As Byte()
                        ReDim pdOutVal(0)
                        ' Toggles based on ValueSIOOut. When True, it writes 0 and shows the Off
                        ' image, otherwise it writes 1 and shows On. The image is updated before
                        ' the write request is issued. ValueSIOOut itself is not changed here.
                        If IOLM.IOL_Master_Port_byRow(e.RowIndex).ValueSIOOut Then
                            pdOutVal(0) = 0
                            DGV_Ports.Rows(e.RowIndex).Cells("p_Out").Value = My.Resources.SIO_Out_Off
                        Else
                            pdOutVal(0) = 1
                            DGV_Ports.Rows(e.RowIndex).Cells("p_Out").Value = My.Resources.SIO_Out_On
                        End If
                        ' Sends a one-byte process-data output for the port, with the port id
                        ' converted to a Byte.
                        IOLM.MCI.IOL_WriteProcessDataOutputsReq(CByte(IOLM.IOL_Master_Port_byRow(e.RowIndex).id), pdOutVal, AddressOf Me.DGV_Ports_CellContentDoubleClick1)
                End Select
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the device editor for the double-clicked row. Header rows, the p_Out column and ports
    ''' without a device are ignored. IOLINK_FALLBACK ports show a message instead.
    ''' </summary>
    Private Sub DGV_Ports_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGV_Ports.CellDoubleClick
        Dim modeNr As CI.eConfiguredMode
        If e.RowIndex < 0 Then Exit Sub
        If e.ColumnIndex = DGV_Ports.Columns.Item("p_Out").Index Then Exit Sub    ' manipulate PD OUT IO-Link-Master
        If IsNothing(IOLM.IOL_Master_Port_byRow(e.RowIndex).Device) Then Exit Sub 'no device attached - no configuration 
        modeNr = IOLM.IOL_Master_Port_byRow(e.RowIndex).PortMode
        If modeNr <> CI.eConfiguredMode.IOLINK_FALLBACK Then
            IOLM.MasterConfigState = IOLM.MasterConfigState
            ' The wait cursor covers only the open call, and the device view is shown after the
            ' cursor is restored.
            Cursor = Cursors.WaitCursor
            GUI_Device_Open.Invoke(IOLM.IOL_Master_Port_byRow(e.RowIndex).Device, vUserRole)
            Cursor = Cursors.Default
            GUI_Device_Show.Invoke()
        Else
            Dim out As MsgBoxResult = MsgBox(msg("NoParWithIOLINKFALLBACK", "Parametrization is not available if port is configured to IO-Link FB"), MsgBoxStyle.Information, cTitel)
        End If
    End Sub

    Private Sub DGV_Ports_CellContentDoubleClick1(ByVal Port As UInt32, ByRef err As CI.eError)

    End Sub


    ''' <summary>
    ''' Refills the port details panel from the first selected row. It is also called with Nothing
    ''' arguments after changes elsewhere to force a refresh. doNothing stays True while controls
    ''' are filled and is reset on both exits.
    ''' </summary>
    Private Sub DGV_Ports_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV_Ports.SelectionChanged
        doNothing = True
        DisplayControl()
        If DGV_Ports.SelectedRows.Count = 0 Then
            doNothing = False
            Return
        End If
        Dim portConfig As Master_Interface.clsIOL_Master_Port = IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index)
        With portConfig
            Select Case portConfig.PortMode
                Case CI.eConfiguredMode.IOLINK, CI.eConfiguredMode.SM_DI, CI.eConfiguredMode.SM_DO, CI.eConfiguredMode.IOLINK_FALLBACK
                    ClearGBPortConfig()
                    ' Revisions other than V1.0 and V1.1 show an empty text.
                    Select Case .ConfiguredRevisionID
                        Case IOLDT_IODI.iIODI.eIOLRevision.V1_0
                            tb_IOLRevision.Text = "V1.0"
                        Case IOLDT_IODI.iIODI.eIOLRevision.V1_1
                            tb_IOLRevision.Text = "V1.1"
                        Case Else
                            tb_IOLRevision.Text = ""
                    End Select
                    ' Pads the hex digits, then keeps the rightmost 4. For example, vendor ID 0x1A
                    ' gives "00001A", which becomes "001A" and so "0x001A". Serial number and
                    ' product ID are shown only when a vendor ID is configured.
                    If .ConfiguredVendorID <> 0 Then
                        tb_VendorID.Text = "0x" & Strings.Right("0000" & Hex(.ConfiguredVendorID), 4)
                        tb_Serialnumber.Text = .ConfiguredSerialNumber
                        tb_ProductID.Text = .ProductId
                    Else
                        tb_Serialnumber.Text = ""
                        tb_ProductID.Text = ""
                    End If
                    If .ConfiguredDeviceID <> 0 Then
                        ' Same padding to 6 digits. For example, 0x12345 becomes "012345".
                        tb_DeviceID.Text = "0x" & Strings.Right("000000" & Hex(.ConfiguredDeviceID), 6)
                    End If
                    ' Only the low 4 bits are used. Level 1 marks vendor and device IDs blue, and
                    ' level 2 also marks the serial number. Values 3 to 15 keep the black set by
                    ' ClearGBPortConfig, and the inspection label keeps its previous color.
                    Select Case CInt(.InspectionLevel) And 15
                        Case 0
                            lbl_Serialnumber.ForeColor = Color.Black
                            lbl_VendorID.ForeColor = Color.Black
                            lbl_DeviceID.ForeColor = Color.Black
                            lbl_InspectionLevel.ForeColor = Color.Black
                        Case 1
                            lbl_Serialnumber.ForeColor = Color.Black
                            lbl_VendorID.ForeColor = Color.Blue
                            lbl_DeviceID.ForeColor = Color.Blue
                            lbl_InspectionLevel.ForeColor = Color.Blue
                        Case 2
                            lbl_Serialnumber.ForeColor = Color.Blue
                            lbl_VendorID.ForeColor = Color.Blue
                            lbl_DeviceID.ForeColor = Color.Blue
                            lbl_InspectionLevel.ForeColor = Color.Blue
                    End Select
                    If Not IsNothing(.Device) Then
                        If Not IsNothing(.Device.DeviceType) Then
                            tb_IODD.Text = .Device.DeviceType.UsedIODD
                        Else
                            tb_IODD.Text = msg("NoIODD", "no IODD available")
                        End If
                    End If
                    ' The masked number is parsed as an enum value. Enum.Parse accepts numeric
                    ' strings even if no member is defined, and then ToString yields the number
                    ' itself.
                    tb_InspectionLevel.Text = CType(System.Enum.Parse(GetType(CI.eInspectionLevel), (CInt(.InspectionLevel) And 15).ToString), CI.eInspectionLevel).ToString
                    cb_InspectionLevel.Text = tb_InspectionLevel.Text
                    tb_DS_Mode.Text = .DSconfigure.ToString
                    cb_DS_Mode.Text = .DSconfigure.ToString
                    ' The CPDL boxes show the configured lengths, and the DPDL boxes show the
                    ' lengths the device declares. When no device object exists, the DPDL boxes
                    ' stay empty.
                    tb_CPDL_I.Text = .NbOfInputData.ToString
                    tb_CPDL_O.Text = .NbOfOutputData.ToString
                    If Not IsNothing(.Device) Then
                        If Not IsNothing(.Device.DeviceType) AndAlso Not IsNothing(.Device.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection) Then
                            ' Converts the first process-data entry from bits to bytes, rounded up
                            ' with (bits + 7) \ 8. For example, 16 bits gives 2 and 12 bits gives 2.
                            tb_DPDL_I.Text = ((.Device.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataIn.bitLength + 7) \ 8).ToString
                            tb_DPDL_O.Text = ((.Device.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataOut.bitLength + 7) \ 8).ToString
                        Else
                            ' Without IODD process-data information, the configured lengths are
                            ' shown as the device lengths.
                            tb_DPDL_I.Text = .NbOfInputData.ToString
                            tb_DPDL_O.Text = .NbOfOutputData.ToString
                        End If
                    End If
                    checkConfiguredPDLength(portConfig)
                Case Else
                    ClearGBPortConfig()
            End Select
            ' Wireless ports show extra unique-ID, adapter and SA controls. The adapter box is
            ' checked when the attached device's own profile is wired IO-Link.
            If .Physics.CommNetProfile = modCommNetProfile.eIOLCommNetProfile.IOLINK_WIRELESS Then
                chk_Adapter.Visible = True
                lbl_UniqueId.Visible = True
                lbl_0x.Visible = True
                tb_UniqueId.Visible = True
                If Not IsNothing(.Device) Then
                    chk_Adapter.Checked = .Device.DeviceType.IOLCommNetProfile.CommNetProfile = modCommNetProfile.eIOLCommNetProfile.IOLINK
                End If
                ' A unique ID of 0 is shown as an empty box rather than formatted.
                If .UniqueId > 0 Then
                    tb_UniqueId.Text = HEX8(.UniqueId)
                Else
                    tb_UniqueId.Text = ""
                End If
                lbl_SA.Visible = True
                tb_SA.Visible = True
                tb_SA.Text = .SA.ToString
            Else
                chk_Adapter.Visible = False
                lbl_UniqueId.Visible = False
                lbl_0x.Visible = False
                tb_UniqueId.Visible = False
                lbl_SA.Visible = False
                tb_SA.Visible = False
            End If
        End With
        ' With a single port the only row is always selected, so its selection colors are set to
        ' plain white and black to keep it from looking highlighted.
        If IOLM.GetNbOfPorts = 1 Then
            DGV_Ports.Rows(0).DefaultCellStyle.SelectionBackColor = Color.White
            DGV_Ports.Rows(0).DefaultCellStyle.SelectionForeColor = Color.Black
        End If
        doNothing = False
    End Sub


    ''' <summary>
    ''' Resets every field of the details panel to empty or default values. Setting SelectedIndex 0
    ''' requires both combo boxes to hold at least one item.
    ''' </summary>
    Private Sub ClearGBPortConfig()
        tb_VendorID.Text = ""
        tb_DeviceID.Text = ""
        tb_ProductID.Text = ""
        tb_Serialnumber.Text = ""
        tb_UniqueId.Text = ""
        tb_SA.Text = "0"
        tb_IODD.Text = ""
        tb_IOLRevision.Text = ""
        chk_Adapter.Checked = False
        tb_CPDL_I.Text = ""
        tb_CPDL_O.Text = ""
        tb_DPDL_I.Text = ""
        tb_DPDL_O.Text = ""
        lbl_Serialnumber.ForeColor = Color.Black
        lbl_VendorID.ForeColor = Color.Black
        lbl_DeviceID.ForeColor = Color.Black
        ' The caller's doNothing value is saved so that a caller that already raised it, such as
        ' DGV_Ports_SelectionChanged, keeps it raised after this returns.
        Dim save As Boolean = doNothing    ' to avoid change events

        doNothing = True
        cb_DS_Mode.SelectedIndex = 0
        cb_DS_Mode.Text = cb_DS_Mode.Items(0).ToString
        tb_DS_Mode.Text = cb_DS_Mode.Items(0).ToString
        cb_InspectionLevel.SelectedIndex = 0
        cb_InspectionLevel.Text = cb_InspectionLevel.Items(0).ToString
        tb_InspectionLevel.Text = cb_InspectionLevel.Items(0).ToString
        If Not (save) Then doNothing = False
    End Sub

End Class
