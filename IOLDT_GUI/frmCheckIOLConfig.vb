' A dialog that compares, port by port, the configuration stored in a master with the devices read
' back from the ports, colours each row by the result and lets the user accept or cancel taking
' the found devices over. The caller runs Open with the master and the array of read-back ports,
' shows the form, then reads TakeOver once a button has hidden it. Open resets TakeOver and the
' changed flag, and OK is enabled only when some port was marked yellow as a takeover candidate.
Imports System.Windows.Forms
Imports IOLDT_C
Imports IOLDT_CI
Imports IOLDT_IODI
Imports IOLDT_M

Public Class frmCheckIOLConfig
    ''' <summary>
    ''' Same signature as Open, so Open can re-invoke itself on the grid's UI thread.
    ''' </summary>
    Private Delegate Sub dlg_Open(ByRef IOLM As Master_Interface, ByRef RP() As Master_Interface.clsIOL_Master_Port)
    ''' <summary>
    ''' Result read by the caller after the form is hidden; Open resets it to No, and the two
    ''' buttons set Yes or Cancel.
    ''' </summary>
    Public TakeOver As Master_Interface.eTakeOver = Master_Interface.eTakeOver.No
    ''' <summary>
    ''' Set during Open when at least one port is marked yellow; it decides whether OK can be
    ''' pressed.
    ''' </summary>
    Private changed As Boolean = False

    Private Sub frmCheckIOLConfig_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tooltip As String

        ' msg is given a lookup key plus the English default text, so these tooltips follow the
        ' chosen language.
        Texts.SetLanguage(Me)

        tooltip = ""
        tooltip &= "High lighting:" & ControlChars.NewLine
        tooltip &= "   yellow: Can be taken over into configuration" & ControlChars.NewLine
        tooltip &= "   red: Wrong device" & ControlChars.NewLine
        tooltip &= "   green: Configuration and found device are matching" & ControlChars.NewLine
        tooltip &= "   white: No device found or port not in IO-Link mode"
        Me.DGV_Config.Columns("online").ToolTipText = msg("frmCheckIOLConfig_tooltip_online", tooltip)

        tooltip = ""
        tooltip &= "Inspection level:" & ControlChars.NewLine
        tooltip &= "   'n' = none" & ControlChars.NewLine
        tooltip &= "   'c' = compatibel" & ControlChars.NewLine
        tooltip &= "   'i' = identical"
        Me.DGV_Config.Columns("InspectionLevel").ToolTipText = msg("frmCheckIOLConfig_tooltip_IL", tooltip)

        Me.DGV_Config.Columns("CRev").ToolTipText = msg("frmCheckIOLConfig_tooltip_CRev", "Configured IO-Link Revision")
        Me.DGV_Config.Columns("ORev").ToolTipText = msg("frmCheckIOLConfig_tooltip_ORev", "Found IO-Link Revision")
    End Sub

    Public Sub Open(ByRef IOLM As Master_Interface, ByRef RP() As Master_Interface.clsIOL_Master_Port)
        ' Called from a non-UI thread, the call is marshalled with a synchronous Invoke and the
        ' Else branch then runs on the UI thread.
        If DGV_Config.InvokeRequired Then
            Dim d As New dlg_Open(AddressOf Open)
            DGV_Config.Invoke(d, New Object() {IOLM, RP})
        Else
            TakeOver = Master_Interface.eTakeOver.No
            DGV_Config.Rows.Clear()
            DGV_Config.Columns(0).HeaderText = IOLM.MasterType.portNameHeader
            changed = False

            ' RP is indexed in parallel with the master's ports, so it must hold at least
            ' GetNbOfPorts entries; a Nothing entry means that port could not be reached.
            For I As Integer = 0 To IOLM.GetNbOfPorts() - 1
                DGV_Config.Rows.Add()
                DGV_Config.Item("Port", I).Value = IOLM.IOL_Master_Port(I).PortName
                DGV_Config.Item("Config", I).Value = IOLM.IOL_Master_Port(I).DeviceName()

                ' The configured revision is shown only when the inspection level compares
                ' revisions at some level; with none the column stays empty.
                Select Case IOLM.IOL_Master_Port(I).InspectionLevel
                    Case CI.eInspectionLevel.none
                        DGV_Config.Item("InspectionLevel", I).Value = "n"
                        DGV_Config.Item("InspectionLevel", I).ToolTipText = "none"
                        DGV_Config.Item("CRev", I).Value = ""
                    Case CI.eInspectionLevel.compatibility
                        DGV_Config.Item("InspectionLevel", I).Value = "c"
                        DGV_Config.Item("InspectionLevel", I).ToolTipText = "compatibel"
                        DGV_Config.Item("CRev", I).Value = IOLRev(IOLM.IOL_Master_Port(I).ConfiguredRevisionID)
                    Case CI.eInspectionLevel.identical
                        DGV_Config.Item("InspectionLevel", I).Value = "i"
                        DGV_Config.Item("InspectionLevel", I).ToolTipText = "identical"
                        DGV_Config.Item("CRev", I).Value = IOLRev(IOLM.IOL_Master_Port(I).ConfiguredRevisionID)
                End Select

                If Not IsNothing(RP(I)) Then    ' Port reachable?
                    ' A found vendor ID of 0 is treated as no device on the port, so both online
                    ' cells are blanked.
                    If RP(I).ConfiguredVendorID <> 0 Then
                        ' Without a device description only the generic name can be shown.
                        If IsNothing(RP(I).Device.DeviceType) Then
                            DGV_Config.Item("online", I).Value = RP(I).Device.GenericDevice.GetGenericName()
                        Else
                            If RP(I).SelectedVariantIndex = -1 Then
                                ' This writes into the caller's port object, so an unresolved
                                ' variant is left as variant 0 after this dialog.
                                RP(I).SelectedVariantIndex = 0      ' Set to variant = none
                                DGV_Config.Item("online", I).Value = RP(I).DeviceName() & " (" & msg("UnkownVariant", "unknown variant") & ")"
                            Else
                                DGV_Config.Item("online", I).Value = RP(I).DeviceName()
                            End If
                        End If
                        DGV_Config.Item("ORev", I).Value = IOLRev(RP(I).ConfiguredRevisionID)
                    Else
                        DGV_Config.Item("online", I).Value = ""
                        DGV_Config.Item("ORev", I).Value = ""
                    End If
                Else ' If no communication with port is possible
                    DGV_Config.Item("online", I).Value = ""
                End If

                If Not IsNothing(RP(I)) Then ' If the port is reachable
                    ' Colouring depends on the configured inspection level; a port with no found
                    ' device (vendor 0) keeps the default colour in every case.
                    Select Case IOLM.IOL_Master_Port(I).InspectionLevel
                        Case CI.eInspectionLevel.none
                            If RP(I).ConfiguredVendorID = 0 Then
                                ' Nothing to do here
                            ElseIf IOLM.IOL_Master_Port(I).ConfiguredVendorID = 0 Then
                                DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.Yellow
                                DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.Yellow
                                changed = True
                            ElseIf IOLM.IOL_Master_Port(I).ConfiguredVendorID = RP(I).ConfiguredVendorID _
                                            And IOLM.IOL_Master_Port(I).ConfiguredDeviceID = RP(I).ConfiguredDeviceID _
                                            And IOLM.IOL_Master_Port(I).ConfiguredRevisionID = RP(I).ConfiguredRevisionID Then
                                ' IDs and revision match, but a configured generic entry versus a
                                ' found device with a description is still offered as a takeover;
                                ' only otherwise is the port green.
                                If Not IsNothing(IOLM.IOL_Master_Port(I).Device.GenericDevice) And Not IsNothing(RP(I).Device.DeviceType) Then
                                    DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.Yellow
                                    DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.Yellow
                                    changed = True
                                Else
                                    DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.LightGreen
                                    DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.LightGreen
                                End If
                            Else    ' Wrong device found
                                DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.Yellow
                                DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.Yellow
                                changed = True
                            End If

                        Case CI.eInspectionLevel.compatibility
                            ' Under compatibility, vendor and device ID must match while the
                            ' revision is ignored; mismatches are salmon and never set changed, so
                            ' they cannot be taken over from here.
                            If RP(I).ConfiguredVendorID = 0 Then
                                ' Nothing to do here
                            ElseIf IOLM.IOL_Master_Port(I).ConfiguredVendorID = 0 Then
                                ' With an empty configuration the Config cell is the one marked,
                                ' not the found device.
                                DGV_Config.Rows(I).Cells("Config").Style.BackColor = Color.LightSalmon
                            ElseIf IOLM.IOL_Master_Port(I).ConfiguredVendorID = RP(I).ConfiguredVendorID _
                                            And IOLM.IOL_Master_Port(I).ConfiguredDeviceID = RP(I).ConfiguredDeviceID Then
                                DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.LightGreen
                                DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.LightGreen
                            Else    ' Wrong device found
                                DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.LightSalmon
                                DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.LightSalmon
                            End If

                        Case CI.eInspectionLevel.identical
                            ' Identical additionally requires the revision and the serial number
                            ' to match; for example, the same device type with another serial
                            ' number ends in salmon.
                            If RP(I).ConfiguredVendorID <> 0 Then
                                If IOLM.IOL_Master_Port(I).ConfiguredVendorID = 0 Then
                                    DGV_Config.Rows(I).Cells("Config").Style.BackColor = Color.LightSalmon
                                ElseIf IOLM.IOL_Master_Port(I).ConfiguredVendorID = RP(I).ConfiguredVendorID _
                                            And IOLM.IOL_Master_Port(I).ConfiguredDeviceID = RP(I).ConfiguredDeviceID _
                                                    And IOLM.IOL_Master_Port(I).ConfiguredRevisionID = RP(I).ConfiguredRevisionID _
                                                    And IOLM.IOL_Master_Port(I).ConfiguredSerialNumber = RP(I).ConfiguredSerialNumber Then
                                    DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.LightGreen
                                    DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.LightGreen
                                Else    ' Wrong device found
                                    DGV_Config.Rows(I).Cells("online").Style.BackColor = Color.LightSalmon
                                    DGV_Config.Rows(I).Cells("ORev").Style.BackColor = Color.LightSalmon
                                End If
                            End If

                    End Select
                End If
            Next

            ' OK stays disabled unless a yellow takeover candidate exists; Cancel remains
            ' available.
            cmdOk.Enabled = changed

            ' Height is the row count times the first row's height, plus 90 for the rest of the
            ' form; with zero rows the loop body never runs and the form is 90 high.
            Dim Y_Height As Integer = 0
            For I As Integer = 0 To DGV_Config.Rows.Count - 1
                Y_Height += DGV_Config.Rows(0).Height
            Next

            Me.Height = Y_Height + 90


        End If
    End Sub

    ''' <summary>
    ''' Turns the revision enum into display text, for example V11 gives "1.1"; any other value
    ''' gives an empty cell.
    ''' </summary>
    Private Function IOLRev(ByVal RevisionId As iIODI.eIOLRevision) As String
        Select Case RevisionId
            Case iIODI.eIOLRevision.V10
                Return "1.0"
            Case iIODI.eIOLRevision.V11
                Return "1.1"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Hiding instead of closing keeps the form and TakeOver readable by the caller.
    ''' </summary>
    Private Sub cmdOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOk.Click
        Me.TakeOver = Master_Interface.eTakeOver.Yes
        Me.Hide()
    End Sub

    Private Sub cmdAbbruch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdAbbruch.Click
        ' Cancel is a value distinct from No, so the caller can tell an explicit abort from a
        ' fresh, unanswered dialog.
        Me.TakeOver = Master_Interface.eTakeOver.Cancel
        Me.Hide()
    End Sub

End Class
