' Edits the details of the port selected in DGV_Ports. Configuration text boxes commit on Enter or
' when focus leaves. Each one clamps, trims or resets its value, writes it into the port object of
' the selected row, and writes the normalized value back into the box. Combo boxes update the same
' port object unless doNothing is set, and then mark the project changed. The data storage clear
' request takes a callback, and that callback marshals itself onto the UI thread before touching
' controls.
Imports IOLDT_C
Imports IOLDT_CI
Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' These delegate signatures mirror callback methods so that a callback can re-invoke itself
    ''' through Control.Invoke when it runs off the UI thread.
    ''' </summary>
    Private Delegate Sub D_SetCursor(ByVal WaitCursor As Boolean)
    Private Delegate Sub dlg_InitConfig()
    Private Delegate Sub dlg_DS_State(Port As UInteger, EventCode As UInteger)
    Private Delegate Sub dlg_GoOnline1(Result As IOLDT_M.Master_Interface.eGoOnlineResult)
    Private Delegate Sub dlg_DisplayControl()
    Private Delegate Sub dlg_MCS_Indication(ByRef MCS As Byte)
    Private Delegate Sub dlg_TimerSIO_Tick1(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)
    Private Delegate Sub dlg_TimerSIO_Tick2(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)
    Private Delegate Sub dlg_cmd_CheckConfig1()
    Private Delegate Sub dlg_cmd_DS_Download1(Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
    Private Delegate Sub dlg_cmd_DS_Download2(Port As UInteger)
    Private Delegate Sub dlg_cmd_DS_Upload1(Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
    Private Delegate Sub dlg_cmd_DS_Upload2(Port As UInteger)
    Private Delegate Sub dlg_frmCheckIOLConfig_Show()


#Region "Control Master Command Implementation"


    Private Delegate Sub dlg_cmd_DS_Clear1(Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
    Private Sub cmd_DS_Clear_Click(sender As Object, e As EventArgs) Handles cmd_DS_Clear.Click
        Dim Port As UInteger
        ' The port id is read from the port object mapped to the selected row, not taken from the
        ' row index itself.
        Port = IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).id
        ' The outcome arrives through cmd_DS_Clear1, which checks InvokeRequired and so may be
        ' called on a non-UI thread.
        IOLM.MCI.IOL_DSCommandReq(Port, IOLDT_CI.CI.eDSCommand.ClearDataStorage, AddressOf Me.cmd_DS_Clear1)
    End Sub
    Private Sub cmd_DS_Clear1(Port As UInteger, ByRef err As IOLDT_CI.CI.eError)
        ' Control.Invoke is synchronous, so the thread that raised the callback waits until the
        ' state box has been updated.
        If tb_DS_State.InvokeRequired = True Then Me.tb_DS_State.Invoke(New dlg_cmd_DS_Clear1(AddressOf cmd_DS_Clear1), Port, err) : Exit Sub
        tb_DS_State.Text = IOLDT_CI.CI.eDSState.inactive.ToString
    End Sub

#End Region

    Private Sub tb_CPDL_I_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_CPDL_I.KeyPress
        ' Chr(13) is Enter. Pressing Enter and then leaving the box runs the update twice, and the
        ' second run sees the already normalized value.
        If (e.KeyChar = Chr(13)) Then
            CPDL_I_changed()
        End If
    End Sub

    Private Sub tb_CPDL_I_Leave(sender As Object, e As EventArgs) Handles tb_CPDL_I.Leave
        CPDL_I_changed()
    End Sub
    Private Sub CPDL_I_changed()
        Dim PDlength As Integer

        ' Val reads only the leading numeric part, so "abc" gives 0. Assigning to Integer rounds,
        ' so "12.7" becomes 13.
        PDlength = Val(tb_CPDL_I.Text)
        ' An out-of-range value is reported and reset to 0, not clamped. For example, "40" shows
        ' the message and stores 0.
        If PDlength < 0 Or PDlength > 32 Then
            MsgBox(msg("ErrorPDlengthConfigured", "valid values for configured length are 0 to 32"), MsgBoxStyle.Critical, cTitel)
            PDlength = 0
        End If

        IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).NbOfInputData = PDlength
        tb_CPDL_I.Text = PDlength.ToString
        ' checkConfiguredPDLength compares the text boxes, not the port object, so it must run
        ' after the box text is rewritten.
        checkConfiguredPDLength(IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index))
    End Sub

    Private Sub tb_CPDL_O_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_CPDL_O.KeyPress
        If (e.KeyChar = Chr(13)) Then
            CPDL_O_changed()
        End If
    End Sub

    Private Sub tb_CPDL_O_Leave(sender As Object, e As EventArgs) Handles tb_CPDL_O.Leave
        CPDL_O_changed()
    End Sub
    ''' <summary>
    ''' This mirrors CPDL_I_changed for the output length and stores it in NbOfOutputData.
    ''' </summary>
    Private Sub CPDL_O_changed()
        Dim PDlength As Integer

        PDlength = Val(tb_CPDL_O.Text)
        If PDlength < 0 Or PDlength > 32 Then
            MsgBox(msg("ErrorPDlengthConfigured", "valid values for configured length are 0 to 32"), MsgBoxStyle.Critical, cTitel)
            PDlength = 0
        End If

        IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).NbOfOutputData = PDlength
        tb_CPDL_O.Text = PDlength.ToString
        checkConfiguredPDLength(IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index))
    End Sub
    ''' <summary>
    ''' Colors a configured length LightSalmon when it is below the value shown in tb_DPDL_I or
    ''' tb_DPDL_O, but only for the listed modes. For example, configured 2 against 4 is
    ''' highlighted. Any other mode resets both boxes to the normal color.
    ''' </summary>
    Private Sub checkConfiguredPDLength(ByRef IOL_Master_Port As IOLDT_M.Master_Interface.clsIOL_Master_Port)
        Select Case IOL_Master_Port.PortMode
            Case CI.eConfiguredMode.iolInput, CI.eConfiguredMode.iolOutput, CI.eConfiguredMode.iolHandlerRdy_V10, CI.eConfiguredMode.uniqueDeviceIdent
                ' An empty or non-numeric box counts as 0 here.
                If CInt(Val(tb_CPDL_I.Text)) < CInt(Val(tb_DPDL_I.Text)) Then
                    tb_CPDL_I.BackColor = Color.LightSalmon
                Else
                    tb_CPDL_I.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
                End If
                If CInt(Val(tb_CPDL_O.Text)) < CInt(Val(tb_DPDL_O.Text)) Then
                    tb_CPDL_O.BackColor = Color.LightSalmon
                Else
                    tb_CPDL_O.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
                End If
            Case Else
                tb_CPDL_I.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
                tb_CPDL_O.BackColor = Color.FromKnownColor(KnownColor.ControlLightLight)
        End Select
    End Sub

    Private Sub tb_Serialnumber_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_Serialnumber.KeyPress
        If (e.KeyChar = Chr(13)) Then
            Serialnumber_changed()
        End If
    End Sub

    Private Sub tb_Serialnumber_Leave(sender As Object, e As EventArgs) Handles tb_Serialnumber.Leave
        Serialnumber_changed()
    End Sub
    Private Sub Serialnumber_changed()

        Dim sN As String
        Dim sAscii() As Byte

        sN = tb_Serialnumber.Text
Check_Length:
        ' The limit is 16 UTF-8 bytes, not 16 characters. Nine "ä" characters take 18 bytes, so
        ' one is trimmed and 8 remain at 16 bytes.
        sAscii = System.Text.Encoding.UTF8.GetBytes(sN)
        If sAscii.Length > 16 Then
            ' Each pass drops the last character and then re-measures the byte length.
            sN = Mid(sN, 1, sN.Length - 1)
            GoTo Check_Length
        End If

        IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).ConfiguredSerialNumber = sN
        tb_Serialnumber.Text = sN
    End Sub

    Private Sub tb_UniqueId_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_UniqueId.KeyPress
        If (e.KeyChar = Chr(13)) Then
            UniqueId_changed()
        End If
    End Sub

    Private Sub tb_UniqueId_Leave(sender As Object, e As EventArgs) Handles tb_UniqueId.Leave
        UniqueId_changed()
    End Sub
    Private Sub UniqueId_changed()

        Dim uid As String
        Dim iuid As Long

        uid = tb_UniqueId.Text
        ' The "&H" prefix makes Val read the text as hex, so "1A" gives 26. Text that is not hex
        ' gives 0.
        iuid = Val("&H" + uid)
        ' A value above &HFFFFFFFF is replaced by 0 instead of being clamped.
        If iuid > &HFFFFFFFFUI Then
            iuid = 0
        End If

        IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).UniqueId = iuid
        ' The box is rewritten from the stored number through modCommon.HEX8, not from the typed
        ' text.
        tb_UniqueId.Text = IOLDT_C.modCommon.HEX8(iuid)
    End Sub
    Private Sub tb_SA_KeyPress(sender As Object, e As KeyPressEventArgs) Handles tb_SA.KeyPress
        If (e.KeyChar = Chr(13)) Then
            SA_changed()
        End If
    End Sub

    Private Sub tb_SA_Leave(sender As Object, e As EventArgs) Handles tb_SA.Leave
        SA_changed()
    End Sub
    Private Sub SA_changed()

        Dim _sa As String
        Dim isa As UInt64

        _sa = tb_SA.Text
        ' Val reads the text as decimal, unlike the hex unique ID. A negative value gives 0.
        isa = Math.Max(Val(_sa), 0)
        ' The upper limit clamps rather than resets, so "200" is stored as &H6F, which is 111.
        If isa > &H6FUI Then
            isa = &H6FUI
        End If

        IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index).SA = isa
        tb_SA.Text = isa.ToString
    End Sub
    Private Sub cb_InspectionLevel_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_InspectionLevel.SelectedIndexChanged
        Dim IOL_Master_Port As IOLDT_M.Master_Interface.clsIOL_Master_Port
        ' Selection changes are ignored while doNothing is set, so the port and the project flag
        ' stay untouched.
        If Not doNothing Then
            IOL_Master_Port = IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index)

            IOL_Master_Port.InspectionLevel = cb_InspectionLevel.SelectedIndex
            ' This only drops the local reference after the write.
            IOL_Master_Port = Nothing
            ' The grid's selection handler is called directly with Nothing for sender and e, so
            ' that handler must not rely on either argument.
            Call DGV_Ports_SelectionChanged(Nothing, Nothing)
            vProject.Changed = True
        End If
    End Sub
    Private Sub cb_DS_Mode_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cb_DS_Mode.SelectedIndexChanged
        If Not doNothing Then
            With IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index)
                ' Enum.Parse requires the combo item text to equal an eDSConfigure member name;
                ' any other text throws ArgumentException.
                .DSconfigure = System.[Enum].Parse(GetType(IOLDT_CI.CI.eDSConfigure), CType(cb_DS_Mode.SelectedItem.ToString, String))
            End With
            vProject.Changed = True
        End If
    End Sub

    Private Sub cmd_Online_Click(sender As Object, e As EventArgs) Handles cmd_Online.Click
        ' The button toggles by the current connection state, and DisplayControl refreshes the
        ' controls after either branch.
        If IOLM.MCI.IOL_IsConnected Then
            GoOffline()
        Else
            GoOnline()
        End If
        DisplayControl()
    End Sub

    Private Sub tb_ProductID_TextChanged(sender As Object, e As EventArgs) Handles tb_ProductID.TextChanged
        ' The tooltip is reset on every text change so it always shows the full current text.
        TT.SetToolTip(tb_ProductID, tb_ProductID.Text)
    End Sub

    Private Sub tb_Serialnumber_TextChanged(sender As Object, e As EventArgs) Handles tb_Serialnumber.TextChanged
        TT.SetToolTip(tb_Serialnumber, tb_Serialnumber.Text)
    End Sub
    ''' <summary>
    ''' Builds one line per grid row in the form "PortName|PinName  data available" or "empty". Any
    ''' non-empty DSdata counts as data.
    ''' </summary>
    Private Function ShowDataStorageContent() As String
        Dim res As String

        res = ""
        ' Every row from 0 to Rows.Count - 1 is looked up through IOL_Master_Port_byRow, so that
        ' mapping must cover every grid row.
        For row = 0 To DGV_Ports.Rows.Count - 1
            res = res & IOLM.IOL_Master_Port_byRow(row).PortName & "|" & IOLM.IOL_Master_Port_byRow(row).PinName & "  "
            If Not IOLM.IOL_Master_Port_byRow(row).DSdata = "" Then
                res = res & "data available" & vbCrLf
            Else
                res = res & "empty" & vbCrLf
            End If
        Next row

        Return (res)
    End Function
    Private Sub lbl_DS_PC_Transfer_MouseHover(sender As Object, e As EventArgs) Handles lbl_DS_PC_Transfer.MouseHover
        ' The text is rebuilt on each hover, so the tooltip reflects the current DSdata of all
        ' ports.
        TT.SetToolTip(lbl_DS_PC_Transfer, ShowDataStorageContent)
    End Sub

    Private Sub chk_Adapter_CheckedChanged(sender As Object, e As EventArgs) Handles chk_Adapter.CheckedChanged
        Dim cPort As IOLDT_M.Master_Interface.clsIOL_Master_Port
        cPort = IOLM.IOL_Master_Port_byRow(DGV_Ports.SelectedRows(0).Index)
        If Not IsNothing(cPort.Device) Then
            ' The check box is forced to match the device's communication profile, so a user click
            ' is undone. Setting Checked here raises CheckedChanged again only when the value
            ' changes, and the second pass sets the same value and stops.
            chk_Adapter.Checked = (cPort.Device.DeviceType.IOLCommNetProfile.CommNetProfile = IOLDT_C.modCommNetProfile.eIOLCommNetProfile.Adapter)
        Else
            ' With no device on the port, the box is always cleared.
            chk_Adapter.Checked = False
        End If
    End Sub


End Class
