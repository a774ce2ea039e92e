' Discovers masters over a USB link and/or a UDP broadcast, lists them in a grid and lets the user
' choose one or more of them into the public SelectedMaster array before the form hides itself.
' open stores the links and the master catalog, and SearchAsOpened clears all results and starts
' the requests for the chosen fieldbus profile. Each request adds its results to the shared df
' list and calls back open_UDP1, which adds grid rows only for entries from ixNew onward. Each
' row's Tag holds its index into df.MasterDiscoveryGet, which the double-click and context-menu
' handlers use to look up the master's status.
Imports IOLDT_C

Public Class frmMasterDiscovery
#Region "Declarations"
    ''' <summary>
    ''' Shared result list for every search. USB, broadcast and single-IP requests all write into
    ''' it, and a grid row's Tag is an index into its MasterDiscoveryGet array.
    ''' </summary>
    Dim df As New IOLDT_CI.CI_LLI.clsMasterDiscoveryList
    Private vFBType As IOLDT_C.modCommNetProfile.eFBCommNetProfile
    Private vMasterType As IOLDT_MC.clsMasterType
    Private vLLI_UDP As IOLDT_CI.CI_LLI
    Private vLLI_USB As IOLDT_CI.CI_LLI
    Private vLLI_RSLinx As IOLDT_CI.CI_LLI
    Private MCtg_BL As IOLDT_MC.MasterCatalogBLInterface

    ''' <summary>
    ''' Length of df.MasterDiscoveryGet just before the latest request. open_UDP1 starts at this
    ''' index so earlier entries are not added to the grid again. For example, if two entries are
    ''' already present, ixNew is 2 and only entries 2 and up become rows.
    ''' </summary>
    Dim ixNew As Integer = 0
    Dim frmCNWP As New frmChangeNetworkParameters
    ''' <summary>
    ''' Set once the user enters an address through TSB_IP. It makes TSB_Repeat query that address
    ''' instead of repeating the search done at open time.
    ''' </summary>
    Dim SearchSpecific As Boolean = False
    ''' <summary>
    ''' Result of the form, starting with zero elements (upper bound -1). Assign fills it, each new
    ''' search empties it, and it is emptied again when a selection contains a master that cannot be
    ''' supported.
    ''' </summary>
    Public SelectedMaster(-1) As IOLDT_CI.CI_LLI.clsMasterDiscoveryGet
    ''' <summary>
    ''' Set to True while a discovery started from open_UDP or TSB_Repeat is running, and cleared at
    ''' the end of open_UDP1. TSB_Repeat ignores clicks while it is set.
    ''' </summary>
    Dim DoNothing As Boolean = False
#End Region

#Region "Form"
    Private Sub frmMasterDiscovery_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Texts.SetLanguage(Me)
    End Sub

    ''' <summary>
    ''' Entry point for callers. The ByRef parameters are only read and copied into fields, never
    ''' assigned, so nothing flows back through them. It also resets the search mode, which means a
    ''' reopened form starts with the default search.
    ''' </summary>
    Public Sub open( _
                                    ByVal FBType As IOLDT_C.modCommNetProfile.eFBCommNetProfile, _
                                    ByRef MasterType As IOLDT_MC.clsMasterType, _
                                    ByRef LLI_UDP As IOLDT_CI.CI_LLI, _
                                    ByRef LLI_USB As IOLDT_CI.CI_LLI, _
                                    ByRef LLI_rslinx As IOLDT_CI.CI_LLI, _
                                    ByRef pMCtg_BL As IOLDT_MC.MasterCatalogBLInterface _
        )
        df.MasterDiscoveryGet = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}

        vFBType = FBType
        vMasterType = MasterType
        vLLI_UDP = LLI_UDP
        vLLI_USB = LLI_USB
        vLLI_RSLinx = LLI_rslinx
        MCtg_BL = pMCtg_BL

        ' Searching by IP goes over the UDP link, so the IP button is shown only for All and for
        ' the Ethernet-based profiles. USB and any other profile hide it.
        Select Case FBType
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.All
                TSB_IP.Visible = True
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherNetIP, _
                    IOLDT_C.modCommNetProfile.eFBCommNetProfile.ProfiNet, _
                    IOLDT_C.modCommNetProfile.eFBCommNetProfile.ModbusTCP, _
                    IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherCAT
                TSB_IP.Visible = True
            Case Else
                TSB_IP.Visible = False
        End Select

        ' Clears any specific-IP mode and any stale busy flag left from an earlier use of the
        ' form.
        SearchSpecific = False
        DoNothing = False
        SearchAsOpened()
    End Sub

    ''' <summary>
    ''' Empties the results, the selection and the grid, then starts the requests for vFBType. For
    ''' All, USB is queried first and UDP second, and both feed the same df and callback. A link
    ''' that is Nothing is skipped.
    ''' </summary>
    Private Sub SearchAsOpened()
        df.MasterDiscoveryGet = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
        SelectedMaster = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
        DGV.Rows.Clear()
        Select Case vFBType
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.USB
                If IsNothing(vLLI_USB) = False Then open_USB()
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherNetIP
                If IsNothing(vLLI_UDP) = False Then open_UDP()
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.ProfiNet, _
                    IOLDT_C.modCommNetProfile.eFBCommNetProfile.ModbusTCP, _
                    IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherCAT
                If IsNothing(vLLI_UDP) = False Then open_UDP()
            Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.All
                If IsNothing(vLLI_USB) = False Then open_USB()
                If IsNothing(vLLI_UDP) = False Then open_UDP()
            Case Else
                ' An unhandled profile closes the view at once with SelectedMaster still empty.
                Me.Hide()
        End Select
    End Sub

#Region "USB"
    Private Sub open_USB()
        ixNew = df.MasterDiscoveryGet.Length
        ' Queries with an empty address and hands results to the same callback as UDP. Unlike
        ' open_UDP, no wait cursor, progress bar or busy flag is set here.
        vLLI_USB.LLI_MasterDiscoveryGetReq("", df, AddressOf open_UDP1)
    End Sub
#End Region

#Region "UDP"
    Private Sub open_UDP()
        ixNew = df.MasterDiscoveryGet.Length
        Cursor = Cursors.WaitCursor
        DGV.Cursor = Cursors.WaitCursor
        StartProgress()
        DoNothing = True
        ' The limited broadcast address reaches all masters on the local network segment. Results
        ' arrive later through open_UDP1.
        vLLI_UDP.LLI_MasterDiscoveryGetReq("255.255.255.255", df, AddressOf open_UDP1)
    End Sub
#Region "Progress"
    ''' <summary>
    ''' The progress bar depends only on time, not on replies. It gains 2 every 100 ms, reaches 100
    ''' after about 5 seconds and then stops, until open_UDP1 resets it.
    ''' </summary>
    Private Sub StartProgress()
        TSB_Progress.Value = 0
        TimerProgress.Interval = 100
        TimerProgress.Enabled = True
    End Sub
    Private Sub ResetProgress()
        TimerProgress.Enabled = False
        TSB_Progress.Value = 0
    End Sub
    Private Sub TimerProgress_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProgress.Tick
        If TSB_Progress.Value <= 98 Then TSB_Progress.Value += 2
    End Sub
#End Region
    ''' <summary>
    ''' Delegate with open_UDP1's signature, so the callback can be marshalled onto the grid's
    ''' thread.
    ''' </summary>
    Private Delegate Sub dlg_open_UDP1(ByVal df As IOLDT_CI.CI_LLI.clsMasterDiscoveryList)
    Private Sub open_UDP1 _
    (ByVal df As IOLDT_CI.CI_LLI.clsMasterDiscoveryList _
    )
        ' The link may call back from another thread. Invoke reruns this method synchronously on
        ' the UI thread, and Exit Sub stops the first call, so the grid is only touched from the
        ' UI thread.
        If DGV.InvokeRequired Then
            DGV.Invoke(New dlg_open_UDP1(AddressOf open_UDP1), df)
            Exit Sub
        End If

        Cursor = Cursors.Default
        DGV.Cursor = Cursors.Default
        ResetProgress()

        ' Only entries added since the request started are processed. If there are none, only the
        ' cursors and the busy flag are restored.
        If df.MasterDiscoveryGet.Length > ixNew Then
            ' DGVIx starts at the current row count and grows only when a row is added, so it
            ' always names the row that was just added.
            Dim DGVIx As Integer = DGV.Rows.Count
            Dim DLLMsgDone As Boolean = False
            For ix = ixNew To df.MasterDiscoveryGet.Length - 1

                ' Entries that carry master info are looked up in the catalog by vendor and device
                ' ID. Entries without info fall through to the "unknown" row at the end.
                If df.MasterDiscoveryGet(ix).noMasterInfo = False Then
                    Dim MType As IOLDT_MC.clsMasterType = MCtg_BL.GetMasterType(df.MasterDiscoveryGet(ix).VendorID, df.MasterDiscoveryGet(ix).DeviceID)
                    If IsNothing(MType) = False Then
                        Dim CheckOK As Boolean = True
                        ' When the caller passed a master type, only entries with exactly its
                        ' vendor and device ID are listed. With Nothing, every catalogued master
                        ' is listed.
                        If IsNothing(vMasterType) = False Then
                            CheckOK = False
                            If vMasterType.DeviceIdentity.vendorId = df.MasterDiscoveryGet(ix).VendorID And _
                               vMasterType.DeviceIdentity.deviceId = df.MasterDiscoveryGet(ix).DeviceID Then
                                CheckOK = True
                            End If
                        End If
                        If CheckOK Then
                            ' The Tag keeps the index into df.MasterDiscoveryGet, since the grid's
                            ' row index and the result index can differ once entries are filtered
                            ' out.
                            DGV.Rows(DGV.Rows.Add()).Tag = ix
                            DGV.Rows(DGVIx).Cells("DGVC_Fieldbus").Value = CType(MType.FieldbusInterface.type, IOLDT_C.modCommNetProfile.eFBCommNetProfile).ToString
                            Dim DisplayText As String = ""
                            ' FW_OutOfDate holds one value, so at most one of these three suffixes
                            ' is applied to the product name.
                            If df.MasterDiscoveryGet(ix).FW_OutOfDate = IOLDT_CI.CI_LLI.eOutOfDate.UpdateRequired Then DisplayText = " ( " & msg("FW_OutOfDate_UR", "firmware update required") & ")"
                            If df.MasterDiscoveryGet(ix).FW_OutOfDate = IOLDT_CI.CI_LLI.eOutOfDate.True Then DisplayText = " ( " & msg("FW_OutOfDate", "master out of date") & ")"
                            If df.MasterDiscoveryGet(ix).FW_OutOfDate = IOLDT_CI.CI_LLI.eOutOfDate.NoDriver Then DisplayText = " ( " & msg("IOLMNoDriver", "no driver") & ")"
                            Dim MT As IOLDT_MC.clsMasterType = MCtg_BL.GetMasterType(df.MasterDiscoveryGet(ix).VendorID, df.MasterDiscoveryGet(ix).DeviceID)
                            If IsNothing(MT) = False Then
                                DGV.Rows(DGVIx).Cells("DGVC_VendorName").Value = MT.DeviceIdentity.vendorName
                                DGV.Rows(DGVIx).Cells("DGVC_ProductName").Value = CStr(MT.GetDeviceName) & DisplayText
                            Else
                                DGV.Rows(DGVIx).Cells("DGVC_VendorName").Value = df.MasterDiscoveryGet(ix).VendorID
                                DGV.Rows(DGVIx).Cells("DGVC_ProductName").Value = df.MasterDiscoveryGet(ix).DeviceID & DisplayText
                            End If

                            DGV.Rows(DGVIx).Cells("DGVC_Address").Value = df.MasterDiscoveryGet(ix).IPAddress
                            DGVIx += 1
                        End If
                    Else
                        'old logic, Master Discovery with all fieldbus only to get information about the master,
                        '           but not flashing
                        If IsNothing(vMasterType) Then
                            ' Masters missing from the catalog are listed only when no specific
                            ' master type was requested.
                            Dim MTypeOK As Boolean = False
                            ' NotSupported entries are always listed so the user can see why. For
                            ' the others, each clsSupportedMaster in IOLDT_C.Custom.AddIn.C9 is
                            ' checked. An empty VendorID accepts any master, a matching VendorID
                            ' with an empty DeviceID accepts every device of that vendor, and
                            ' otherwise both IDs must match.
                            If df.MasterDiscoveryGet(ix).FW_OutOfDate <> IOLDT_CI.CI_LLI.eOutOfDate.NotSupported Then
                                For Each MstrType As IOLDT_C.cls1.clsSupportedMaster In IOLDT_C.Custom.AddIn.C9
                                    If MstrType.VendorID = "" Then
                                        MTypeOK = True
                                        Exit For
                                    ElseIf MstrType.VendorID = df.MasterDiscoveryGet(ix).VendorID And MstrType.DeviceID = "" Then
                                        MTypeOK = True
                                        Exit For
                                    ElseIf MstrType.VendorID = df.MasterDiscoveryGet(ix).VendorID AndAlso MstrType.DeviceID = df.MasterDiscoveryGet(ix).DeviceID Then
                                        MTypeOK = True
                                        Exit For
                                    End If
                                Next
                            Else
                                MTypeOK = True
                            End If

                            If MTypeOK Then
                                DGV.Rows(DGV.Rows.Add()).Tag = ix
                                Dim CheckText As String = ""
                                ' NotSupported and NoDriver rows are labelled USB. Any other
                                ' status is overwritten in df with NoMasterFound, so a later
                                ' double-click asks the user to import the master description.
                                Select Case df.MasterDiscoveryGet(ix).FW_OutOfDate
                                    Case IOLDT_CI.CI_LLI.eOutOfDate.NotSupported
                                        DGV.Rows(DGVIx).Cells("DGVC_Fieldbus").Value = "USB"
                                        CheckText = " ( " & msg("IOLMNotSupported", "master is not supported") & ")"
                                    Case IOLDT_CI.CI_LLI.eOutOfDate.NoDriver
                                        DGV.Rows(DGVIx).Cells("DGVC_Fieldbus").Value = "USB"
                                        CheckText = " ( " & msg("IOLMNoDriver", "no driver") & ")"
                                    Case Else
                                        df.MasterDiscoveryGet(ix).FW_OutOfDate = IOLDT_CI.CI_LLI.eOutOfDate.NoMasterFound
                                        DGV.Rows(DGVIx).Cells("DGVC_Fieldbus").Value = "unknown"
                                        CheckText = " ( " & msg("IOLMmissing", "master description missing") & ")"
                                End Select
                                DGV.Rows(DGVIx).Cells("DGVC_VendorName").Value = df.MasterDiscoveryGet(ix).VendorID
                                DGV.Rows(DGVIx).Cells("DGVC_ProductName").Value = df.MasterDiscoveryGet(ix).DeviceID & CheckText
                                DGV.Rows(DGVIx).Cells("DGVC_Address").Value = df.MasterDiscoveryGet(ix).IPAddress
                                DGVIx += 1
                            End If
                        End If
                    End If
                Else
                    ' The master answered discovery but gave no details. The row is filled with
                    ' "unknown" and marked NoMasterFound, and the VPN hint below is shown once per
                    ' callback, however many such entries arrived.
                    DLLMsgDone = True
                    DGV.Rows(DGV.Rows.Add()).Tag = ix
                    df.MasterDiscoveryGet(ix).FW_OutOfDate = IOLDT_CI.CI_LLI.eOutOfDate.NoMasterFound
                    DGV.Rows(DGVIx).Cells("DGVC_Fieldbus").Value = "unknown"
                    DGV.Rows(DGVIx).Cells("DGVC_VendorName").Value = "unknown"
                    DGV.Rows(DGVIx).Cells("DGVC_ProductName").Value = "unknown"
                    DGV.Rows(DGVIx).Cells("DGVC_Address").Value = df.MasterDiscoveryGet(ix).IPAddress
                    DGVIx += 1
                End If
            Next
            If DLLMsgDone Then
                MsgBox(msg("MasterDiscoverySameSubNetVPN", "In minimum one master did answer on master discovery request but did not answer on further services. This happens if a VPN connection is established to the same IP subnet ID. Please disconnect the VPN connection."), MsgBoxStyle.Information, cTitel)
            End If
        End If
        ' Allows TSB_Repeat again once the results have been handled.
        DoNothing = False
    End Sub
#End Region
#End Region

#Region "DGV"
    ''' <summary>
    ''' The header row (index -1) is ignored. Only the False and Unknown statuses lead to Assign,
    ''' and every other status shows a message explaining why the master cannot be used. Assign
    ''' works on the current selection, not on e.RowIndex.
    ''' </summary>
    Private Sub DGV_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellDoubleClick
        If e.RowIndex < 0 Then Exit Sub
        Select Case df.MasterDiscoveryGet(DGV.Rows(e.RowIndex).Tag).FW_OutOfDate
            Case IOLDT_CI.CI_LLI.eOutOfDate.False, IOLDT_CI.CI_LLI.eOutOfDate.Unknown
                Assign()
            Case IOLDT_CI.CI_LLI.eOutOfDate.UpdateRequired
                MsgBox(msg("FW_OutOfDate_UR_msg", "firmware update required text"), MsgBoxStyle.Exclamation, cTitel)
            Case IOLDT_CI.CI_LLI.eOutOfDate.True
                MsgBox(msg("FW_OutOfDate_msg", "master out of date text"), MsgBoxStyle.Exclamation, cTitel)
            Case IOLDT_CI.CI_LLI.eOutOfDate.NoMasterFound
                MsgBox(msg("IOLMmissingInstall", "Please import master description"), MsgBoxStyle.Exclamation, cTitel)
            Case IOLDT_CI.CI_LLI.eOutOfDate.NoDriver
                MsgBox(msg("IOLMNoDriver1", "Driver not installed. Please install."), MsgBoxStyle.Exclamation, cTitel)
            Case IOLDT_CI.CI_LLI.eOutOfDate.NotSupported
                MsgBox(msg("IOLMNotSupported1", "This Master is not supported. Please contact manufacturer's or ELNERO support."), MsgBoxStyle.Exclamation, cTitel)
        End Select
    End Sub

    ''' <summary>
    ''' Checks only the first selected row's status. NoMasterFound, NoDriver and NotSupported have
    ''' no case here, so choosing the item does nothing for them.
    ''' </summary>
    Private Sub CMSDGV_Assign_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CMSDGV_Assign.Click
        If DGV.SelectedRows.Count > 0 Then
            Select Case df.MasterDiscoveryGet(DGV.SelectedRows(0).Tag).FW_OutOfDate
                Case IOLDT_CI.CI_LLI.eOutOfDate.False, IOLDT_CI.CI_LLI.eOutOfDate.Unknown
                    Assign()
                Case IOLDT_CI.CI_LLI.eOutOfDate.UpdateRequired
                    MsgBox(msg("FW_OutOfDate_UR_msg", "firmware update required text"), MsgBoxStyle.Exclamation, cTitel)
                Case IOLDT_CI.CI_LLI.eOutOfDate.True
                    MsgBox(msg("FW_OutOfDate_msg", "master out of date text"), MsgBoxStyle.Exclamation, cTitel)
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Rows whose vendor cell starts with "0x" or reads "unknown" mark the whole selection as
    ''' unsupported. Other rows are matched to the first df entry with the same IP address. The
    ''' result is all-or-nothing: one unsupported row empties SelectedMaster and keeps the form
    ''' open; otherwise the form hides and the caller can read SelectedMaster.
    ''' </summary>
    Private Sub Assign()
        If DGV.SelectedRows.Count > 0 Then
            Dim MDMaster_NotSupported As Boolean = False
            For ixDGV = 0 To DGV.SelectedRows.Count - 1
                If Mid(DGV.SelectedRows(ixDGV).Cells("DGVC_VendorName").Value.ToString, 1, 2) = "0x" Or _
                    DGV.SelectedRows(ixDGV).Cells("DGVC_VendorName").Value.ToString = "unknown" Then
                    MDMaster_NotSupported = True
                Else
                    For ixdf = 0 To df.MasterDiscoveryGet.Length - 1
                        If DGV.SelectedRows(ixDGV).Cells("DGVC_Address").Value.ToString = df.MasterDiscoveryGet(ixdf).IPAddress Then
                            ' Grows the array by one element while keeping the entries already
                            ' chosen. Because the match is by address rather than Tag, entries
                            ' that share an IP address resolve to the first one.
                            ReDim Preserve SelectedMaster(SelectedMaster.Length)
                            SelectedMaster(SelectedMaster.Length - 1) = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet
                            SelectedMaster(SelectedMaster.Length - 1) = df.MasterDiscoveryGet(ixdf)
                            Exit For
                        End If
                    Next
                End If
            Next
            If MDMaster_NotSupported Then
                MsgBox(msg("NotValidMaster", "The selection contains masters which can't be supported."), MsgBoxStyle.Exclamation, cTitel)
                ReDim SelectedMaster(-1)

            Else
                Me.Hide()
            End If
        End If
    End Sub

    Private Sub CMSDGV_Blink_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CMSDGV_Blink.Click
        ' Sends a blink request over the UDP link to the first selected master's address, with no
        ' callback.
        If DGV.SelectedRows.Count > 0 Then
            Dim MParametizationToolCommunicationBL As IOLDT_M.clsMaster = Nothing
            vLLI_UDP.LLI_MasterDiscoveryBlinkReq _
            (df.MasterDiscoveryGet(DGV.SelectedRows(0).Tag).IPAddress, Nothing)
        End If
    End Sub

    Private Sub CMSDGV_ChangeNetworkParameters_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles CMSDGV_ChangeNetworkParameters.Click
        ' Acts on the first selected row. The dialog is one reused instance and is shown modally.
        ' The lookup matches the row to df by IP address.
        Dim RowIx As Integer = DGV.SelectedRows(0).Index
        If Mid(DGV.Rows(RowIx).Cells("DGVC_VendorName").Value.ToString, 1, 2) = "0x" Then
            MsgBox(msg("NotValidMaster", "Not a valid master, please contact the support team"), MsgBoxStyle.Exclamation, cTitel)
            ReDim SelectedMaster(-1)
        Else
            For ixdf = 0 To df.MasterDiscoveryGet.Length - 1
                If DGV.Rows(RowIx).Cells("DGVC_Address").Value.ToString = df.MasterDiscoveryGet(ixdf).IPAddress Then
                    frmCNWP.Open(df.MasterDiscoveryGet(ixdf), MCtg_BL, vLLI_UDP)
                    frmCNWP.ShowDialog()
                    ' A master whose network settings changed may answer under a new address, so
                    ' the open-time search is run again to refresh the list.
                    If frmCNWP.NetworkParametersChanged Then
                        SearchAsOpened()
                    End If
                    Exit For
                End If
            Next
        End If
    End Sub

    Private Sub CMSDGV_Opening _
    (ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) _
    Handles CMSDGV.Opening
        ' The menu is cancelled unless exactly one row is selected and its IDs are in the catalog.
        ' For one row, the items shown depend on the catalogued fieldbus type.
        If DGV.SelectedRows.Count = 1 Then
            Dim VendorID As String = df.MasterDiscoveryGet(DGV.SelectedRows(0).Tag).VendorID
            Dim DeviceID As String = df.MasterDiscoveryGet(DGV.SelectedRows(0).Tag).DeviceID
            ' Any nonzero value in the lowest three bits of MasterConfigStatus hides the Change
            ' Network Parameters item.
            Dim NoIPDevice As Boolean = (df.MasterDiscoveryGet(DGV.SelectedRows(0).Tag).MasterConfigStatus And 7) <> 0
            Dim MType As IOLDT_MC.clsMasterType = MCtg_BL.GetMasterType(VendorID, DeviceID)
            If IsNothing(MType) = False Then
                Select Case MType.FieldbusInterface.type
                    Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherNetIP, _
                            IOLDT_C.modCommNetProfile.eFBCommNetProfile.ProfiNet, _
                            IOLDT_C.modCommNetProfile.eFBCommNetProfile.ModbusTCP, _
                            IOLDT_C.modCommNetProfile.eFBCommNetProfile.EtherCAT
                        Me.CMSDGV_Assign.Visible = True
                        ' Blink and IP-settings items also follow the catalog's per-master
                        ' capability flags.
                        CMSDGV_Blink.Visible = Not MType.FieldbusInterface.MasterToolCommunication.blinkNotSupported
                        CMSDGV_ChangeNetworkParameters.Visible = Not NoIPDevice And Not MType.FieldbusInterface.MasterToolCommunication.IPSettingsNotSupported

                    Case IOLDT_C.modCommNetProfile.eFBCommNetProfile.USB
                        Me.CMSDGV_Assign.Visible = True
                        CMSDGV_Blink.Visible = False
                        CMSDGV_ChangeNetworkParameters.Visible = False
                    Case Else
                        Me.CMSDGV_Assign.Visible = False
                        CMSDGV_Blink.Visible = False
                        CMSDGV_ChangeNetworkParameters.Visible = False
                End Select
            Else
                Me.CMSDGV_Assign.Visible = False
                CMSDGV_Blink.Visible = False
                CMSDGV_ChangeNetworkParameters.Visible = False
                e.Cancel = True
            End If
        Else
            e.Cancel = True
        End If
        If DGV.SelectedRows.Count > 1 Then
            Me.CMSDGV_Assign.Visible = True
            CMSDGV_Blink.Visible = False
            CMSDGV_ChangeNetworkParameters.Visible = False
        End If

    End Sub
#End Region

#Region "TS"
    ''' <summary>
    ''' Ignored while a search is still running. It repeats the open-time search unless the user has
    ''' entered an address and DefaultSearchIP is not empty; in that case it sends a single request
    ''' to that address.
    ''' </summary>
    Private Sub TSB_Repeat_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TSB_Repeat.Click
        If DoNothing Then Exit Sub
        DoNothing = True
        If DefaultSearchIP = "" Or SearchSpecific = False Then
            SearchAsOpened()
        Else
            If IsNothing(vLLI_UDP) = False Then
                df.MasterDiscoveryGet = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
                SelectedMaster = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
                DGV.Rows.Clear()
                ' The results were just emptied, so ixNew becomes 0 and every returned entry is
                ' shown.
                ixNew = df.MasterDiscoveryGet.Length
                Cursor = Cursors.WaitCursor
                DGV.Cursor = Cursors.WaitCursor
                StartProgress()
                vLLI_UDP.LLI_MasterDiscoveryGetReq(DefaultSearchIP, df, AddressOf open_UDP1)
            End If
        End If
    End Sub

    Private Sub TSB_IP_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TSB_IP.Click
        Dim IPAddress As String
        Dim ValidIP As Boolean = False
        Do
            IPAddress = InputBox(msg("EnterIP", "Please enter IP address"), msg("EnterIPTitel", "Search by IP address"), DefaultSearchIP)
            If IPAddress = "" Then Exit Sub
            ValidIP = System.Text.RegularExpressions.Regex.IsMatch(IPAddress, "^((25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)\.){3}(25[0-5]|2[0-4][0-9]|[01]?[0-9][0-9]?)$\b")
        Loop While ValidIP = False
        ' Saved so the next prompt is prefilled with it and TSB_Repeat searches this address
        ' again.
        DefaultSearchIP = IPAddress
        SearchSpecific = True
        ' Same reset-and-request sequence as open_UDP, but sent to the single entered address
        ' instead of the broadcast address.
        If IsNothing(vLLI_UDP) = False Then
            df.MasterDiscoveryGet = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
            SelectedMaster = New IOLDT_CI.CI_LLI.clsMasterDiscoveryGet() {}
            DGV.Rows.Clear()
            ixNew = df.MasterDiscoveryGet.Length
            Cursor = Cursors.WaitCursor
            DGV.Cursor = Cursors.WaitCursor
            StartProgress()
            vLLI_UDP.LLI_MasterDiscoveryGetReq(DefaultSearchIP, df, AddressOf open_UDP1)
        End If
    End Sub

    ''' <summary>
    ''' There is no firmware-status check here. Assign rejects rows only by the text in their vendor
    ''' cell.
    ''' </summary>
    Private Sub TSB_Assign_Click _
    (ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles TSB_Assign.Click
        If DGV.SelectedRows.Count > 0 Then
            Assign()
        End If
    End Sub
#End Region
End Class
