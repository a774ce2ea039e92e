' Displays and edits IO-Link device data. It reads the 16-byte direct parameter page at index 0
' and decodes it into cycle times, process data lengths and flags. It polls process data inputs
' and outputs on a timer, and lets the user read and write indexed parameters and write process
' data outputs. Every request goes through D.DCI with a callback that may run on another thread,
' so each callback re-invokes itself on the UI thread before touching controls. The host calls
' open to bind the device and role, then calls Activate or Deactivate as the page is shown or
' left. TPDFlags records which requests are still outstanding, and ReadData and WriteData keep the
' last bytes so a change of display format can re-render them.
Imports System.Threading
Imports IOLDT_C.modCommon
Imports IOLDT_CI
Imports IOLDT_CI.CI
Imports IOLDT_D
Imports IOLDT_D.Device_Interface
Imports IOLDT_D.Device_Interface.eUserRole
Imports IOLDT_IODI.iIODI

Public Class ucGeneric

#Region "Properties and Variables"
    ''' <summary>
    ''' Delegate declarations
    ''' </summary>
    ''' <remarks></remarks>
    Private Delegate Sub D_cmdRead_Click1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
    ''' <summary>
    ''' Each delegate has the same signature as the callback or public method it wraps, so that
    ''' method can pass its own arguments to Control.Invoke and run again on the UI thread.
    ''' </summary>
    Private Delegate Sub dlg_cmdWrite_Click1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
    Private Delegate Sub D_ViewPDIN(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
    Private Delegate Sub D_ViewPDOUT(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
    Private Delegate Sub dlg_open(ByRef pD As Device_Interface, ByVal pUserRole As eUserRole)
    Private Delegate Sub dlg_open1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
    Private Delegate Sub dlg_EventIndication(ByVal Evt As IOLDT_IODI.iIODI.clsEvent)

    ''' <summary>
    ''' Device interface set by open; every read, write and process data request goes through its
    ''' DCI member, and its master's configuration status decides whether process data output may be
    ''' written.
    ''' </summary>
    Private D As Device_Interface
    Private vUserRole As eUserRole
    ''' <summary>
    ''' Process data lengths in bytes, decoded from direct parameter bytes 5 and 6 in open1; they
    ''' stay 0 until that read succeeds and limit how many bytes the process data views show.
    ''' </summary>
    Private NbPDout As Integer = 0
    Private NbPDin As Integer = 0
    ''' <summary>
    ''' True only between Activate and Deactivate; while it is False the timer tick returns at once.
    ''' </summary>
    Private vActive As Boolean = False
    ''' <summary>
    ''' Bit mask of outstanding asynchronous requests: 1 for process data input, 2 for process data
    ''' output, 4 for the direct parameter read. Each callback clears its own bit, and the timer is
    ''' restarted only when the mask reaches 0.
    ''' </summary>
    Private TPDFlags As Byte = 0
    ''' <summary>
    ''' Last bytes read and last bytes written, kept so that a change of display format re-renders
    ''' them instead of reparsing the text boxes.
    ''' </summary>
    Private ReadData() As Byte
    Private WriteData() As Byte

#End Region

#Region "Procedures"
    ''' <summary>
    ''' basic initialization of the user control 
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        CMSReadIndex.Items.Clear()
        ' All read menu items share one click handler, which takes the number between the square
        ' brackets of the item text as the index, so each item text must keep the "[n]" form.
        With CMSReadIndex.Items.Add("V_DirectParameters_1 [0]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_DirectParameters_2 [1]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_DataStorageIndex [3]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_DeviceAccessLocks [12]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProfileCharacteristic [13]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_PDInputDescriptor [14]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_PDOutputDescriptor [15]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_VendorName [16]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_VendorText [17]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProductName [18]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProductID [19]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProductText [20]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_SerialNumber [21]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_HardwareRevision [22]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_FirmwareRevision [23]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ApplicationSpecificTag [24]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ErrorCount [32]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_DeviceStatus [36]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_DetailedDeviceStatus [37]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProcessDataInput [40]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_ProcessDataOutput [41]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        With CMSReadIndex.Items.Add("V_OffsetTime [48]")
            AddHandler .Click, AddressOf CMSReadIndexClick
        End With
        ' The write menu offers a smaller set of indices, and its handler only fills the write
        ' fields without sending anything.
        CMSWriteIndex.Items.Clear()
        With CMSWriteIndex.Items.Add("V_DirectParameters_2 [1]")
            AddHandler .Click, AddressOf CMSWriteIndexClick
        End With
        With CMSWriteIndex.Items.Add("V_SystemCommand [2]")
            AddHandler .Click, AddressOf CMSWriteIndexClick
        End With
        With CMSWriteIndex.Items.Add("V_DeviceAccessLocks [12]")
            AddHandler .Click, AddressOf CMSWriteIndexClick
        End With
        With CMSWriteIndex.Items.Add("V_ApplicationSpecificTag [24]")
            AddHandler .Click, AddressOf CMSWriteIndexClick
        End With

        Dim tip As String
        ' msg is given a key and a default text; the results become tooltips for the message box
        ' and for both byte string input boxes.
        tip = msg("Generic_ToolTip_Messagebox", "Event (<Type> <Mode>): <Code> : <Name> : <Description>" & vbNewLine & "  Type:" & vbNewLine & "      E    Error" & vbNewLine & "      W  Warning" & vbNewLine & "      N   Notification" & vbNewLine & "  Mode:" & vbNewLine & "      >>  appears" & vbNewLine & "      <<  disappears" & vbNewLine & "             single shot")
        TT_Messagebox.SetToolTip(GBMessages, tip)
        tip = msg("ByteStringInputFormats", "Byte string input formats:" & vbNewLine & vbNewLine & "       hex  :     54 65 73 74 2A 31 2a" & vbNewLine & "                     546573742a312A" & vbNewLine & "       dec  :     84 101 115 116 42 49 42" & vbNewLine & "       char :     Test*1*")
        TT_Messagebox.SetToolTip(tbWritePDOut, tip)
        TT_Messagebox.SetToolTip(tbWriteData, tip)

    End Sub

    ''' <summary>
    ''' prepare all
    ''' </summary>
    Public Sub open(ByRef pD As Device_Interface, ByVal pUserRole As eUserRole)
        ' open may be called from a non-UI thread; in that case it re-runs itself through the
        ' message box's Invoke with the same arguments.
        If tbMessages.InvokeRequired Then
            Dim dlg As New dlg_open(AddressOf open)
            tbMessages.Invoke(dlg, New Object() {pD, pUserRole})
        Else
            ' Fields are reset before the new device is bound, so values from a previously opened
            ' device do not remain visible.
            Clear()
            D = pD
            vUserRole = pUserRole
            ' The page stays inactive until Activate, so the timer enabled below does no polling
            ' yet.
            vActive = False
            Dim ReadReqPending As Boolean = False
            If Not IsNothing(pD.DCI) Then
                ' A direct parameter read at index 0, subindex 0 is started only when a device is
                ' communicating; bit 4 of TPDFlags marks it as outstanding, and open1 clears that
                ' bit.
                Select Case pD.DCI.IOL_GetCommState
                    Case CI.eDeviceConnected.type3WithPD, CI.eDeviceConnected.type2NoCOMMNoPD
                        'start reading Direct Parameter
                        TPDFlags = TPDFlags Or 4
                        D.DCI.IOL_ReadReq(0, 0, AddressOf open1)
                        ReadReqPending = True
                        Thread.Sleep(100)
                    Case CI.eDeviceConnected.NoMaster
                        WriteToMessageBox("Master is not connected", True)
                    Case CI.eDeviceConnected.NoDevice
                        WriteToMessageBox("Device is not connected", True)
                End Select
                ' Hex is restored as the display format each time a device is opened.
                SetFormat(eFormat.hex)
                ' Polling runs every 500 ms, but each tick first checks vActive.
                TimerProcessData.Interval = 500
                TimerProcessData.Enabled = True
            Else
                WriteToMessageBox("no master assigned", True)
            End If
            ' Observers may read but not write, so the write text boxes become read-only and the
            ' write buttons are disabled.
            tbWritePDOut.ReadOnly = vUserRole = eUserRole.Observer
            cmdWritePDOut.Enabled = vUserRole <> eUserRole.Observer

            tbWriteIndex.ReadOnly = vUserRole = eUserRole.Observer
            tbWriteSubindex.ReadOnly = vUserRole = eUserRole.Observer
            tbWriteData.ReadOnly = vUserRole = eUserRole.Observer
            cmdWrite.Enabled = vUserRole <> eUserRole.Observer

            ' EnablePDOut runs last, so its stricter rule for the process data output controls
            ' overrides the Observer setting made just above.
            EnablePDOut()
        End If
    End Sub

    Private Sub EnablePDOut()
        ' Process data output may be written only when bit 0 of the master's configuration status
        ' is clear and the role is not Observer; a status of 3, for example, gives 3 And 1 = 1 and
        ' disables both controls for every role.
        Dim x As Boolean = (D.MyMaster.MasterConfigStatus And 1) = 0 And vUserRole <> eUserRole.Observer
        tbWritePDOut.Enabled = x
        cmdWritePDOut.Enabled = x
    End Sub

    ''' <summary>
    ''' enable Process Data and Direct Parameter read after change to the page
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Activate()
        ' Resetting TPDFlags and enabling the timer restarts polling, even if a callback from an
        ' earlier round never cleared its bit.
        vActive = True
        TPDFlags = 0
        TimerProcessData.Enabled = True
        EnablePDOut()
    End Sub

    ''' <summary>
    ''' disable Process Data and Direct Parameter read before change to any other page
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Deactivate()
        ' Only the flag is cleared; the timer keeps ticking, but each tick returns at once.
        vActive = False
    End Sub

    ''' <summary>
    ''' Write Event information to the Message Box
    ''' </summary>
    ''' <param name="Evt"></param>
    Public Sub EventIndication(ByVal Evt As IOLDT_IODI.iIODI.clsEvent)
        ' Events may be raised off the UI thread, so the call is repeated through Invoke before
        ' the text box is touched.
        If tbMessages.InvokeRequired Then
            Dim dlg As New dlg_EventIndication(AddressOf EventIndication)
            tbMessages.Invoke(dlg, New Object() {Evt})
        Else
            Dim p As String
            ' Mode "a" shows ">>", mode "d" shows "<<", and any other mode leaves the arrow blank,
            ' matching the tooltip legend.
            Select Case Evt.Mode
                Case "a" : p = " >>): "
                Case "d" : p = " <<): "
                Case Else : p = "   ): "
            End Select
            ' The event's own appearance time is used, so WriteToMessageBox is called without
            ' another timestamp. A sample line is " 9:05:03.007 : Event (E >>): 16 : Name :
            ' Description"; the description is added only when a name exists.
            Dim t As String = GetTimeStamp(Evt.appeared) & " : Event (" & Evt.Type & p & Evt.Code
            If Evt.Name <> "" Then
                t &= " : " & Evt.Name
                If Evt.Description <> "" Then t &= " : " & Evt.Description
            End If
            WriteToMessageBox(t, False)
        End If
    End Sub

    Private Function GetTimeStamp(ByVal appeared As DateTime) As String
        ' The hour is padded with a space, minutes and seconds with zeros to two digits, and
        ' milliseconds to three; 9 h 5 min 3 s 7 ms gives " 9:05:03.007".
        Return Strings.Right("  " & appeared.Hour.ToString, 2) & ":" & Strings.Right("00" & appeared.Minute.ToString, 2) & ":" & Strings.Right("00" & appeared.Second.ToString, 2) & "." & Strings.Right("000" & appeared.Millisecond.ToString, 3)
    End Function

    ''' <summary>
    ''' get the Display format for Direct Parameter data, Process Data and Parameter data
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function GetFormat() As eFormat
        ' The boxes are tested in the order char, hex, dec; if none is checked, the default value
        ' of eFormat is returned.
        If chkChr.Checked Then Return eFormat.char
        If chkHex.Checked Then Return eFormat.hex
        If chkDec.Checked Then Return eFormat.dec
        Return Nothing
    End Function

    ''' <summary>
    ''' set the Display format for Direct Parameter data, Process Data and Parameter data
    ''' </summary>
    ''' <param name="f"></param>
    ''' <remarks></remarks>
    Private Sub SetFormat(ByVal f As eFormat)
        ' For each of the three formats exactly one box ends up checked; any other value changes
        ' nothing.
        Select Case f
            Case eFormat.char
                chkChr.Checked = True
                chkDec.Checked = False
                chkHex.Checked = False
            Case eFormat.dec
                chkChr.Checked = False
                chkDec.Checked = True
                chkHex.Checked = False
            Case eFormat.hex
                chkChr.Checked = False
                chkDec.Checked = False
                chkHex.Checked = True
        End Select
    End Sub

    ''' <summary>
    ''' callback for the start of Direct Parameter Read to get initial values for the display
    ''' </summary>
    ''' <param name="Port"></param>
    ''' <param name="Index"></param>
    ''' <param name="subindex"></param>
    ''' <param name="data"></param>
    ''' <param name="IOL_ErrorCode"></param>
    ''' <param name="err"></param>
    ''' <remarks></remarks>
    Private Sub open1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
        ' This is called when the request completes, possibly off the UI thread, so it re-invokes
        ' itself on the UI thread.
        If tbBytes.InvokeRequired Then
            Dim dlg As New dlg_open1(AddressOf open1)
            tbBytes.Invoke(dlg, New Object() {Port, Index, subindex, data, IOL_ErrorCode, err})
        Else
            ' A reply for another index or subindex is only reported; the data is still decoded
            ' below if it passes the checks.
            If Index <> 0 Or subindex <> 0 Then
                WriteToMessageBox("IO-Link Error with ReadReq: Wrong Data", True)
            End If
            ' Only an error-free reply of exactly 16 bytes is decoded; otherwise the fields stay
            ' as they are, but the pending bit is still cleared below.
            If err = CI.eError.NoError AndAlso IOL_ErrorCode = 0 AndAlso Not IsNothing(data) AndAlso data.Length = 16 Then
                tbBytes.Text = DisplayByteString(data, eFormat.hex, -1)
                Dim pm As New CI.clsPortMode
                ' Bytes 1 and 2 become cycle times through clsPortMode.GetCycleTime; byte 3 is
                ' shown in hex, and its bit 0 sets the ISDU indicator.
                tb1.Text = pm.GetCycleTime(data(1)).ToString
                tb2.Text = pm.GetCycleTime(data(2)).ToString
                tb3.Text = "0x" & HEX2(data(3))
                If (data(3) And 1) > 0 Then cbISDU.Checked = True Else cbISDU.Checked = False
                ' A byte 4 value of &H10 is shown as "1.0"; every other value is shown as "1.1".
                If data(4) = &H10 Then tb4.Text = "1.0" Else tb4.Text = "1.1"
                ' The SIO indicator is only set here; Clear resets it when a device is opened.
                If (data(5) And &H40) > 0 Then cbSIO.Checked = True
                ' Bit 7 of byte 5 selects the unit of the 5-bit length in bits 0-4. For bytes the
                ' length is value+1, so &H83 gives 4 bytes. For bits the value itself is shown and
                ' rounded up to whole bytes, so &H0C is 12 bits and (12+7)\8 = 2 bytes.
                If (data(5) And &H80) > 0 Then
                    lbl5B.Text = "Bytes"
                    NbPDin = (data(5) And &H1F) + 1
                    tb5.Text = ((data(5) And &H1F) + 1).ToString
                Else
                    lbl5B.Text = "Bits"
                    NbPDin = ((data(5) And &H1F) + 7) \ 8
                    tb5.Text = (data(5) And &H1F).ToString
                End If

                ' Byte 6 encodes the output length the same way byte 5 does for inputs.
                If (data(6) And &H80) > 0 Then
                    lbl6B.Text = "Bytes"
                    NbPDout = (data(6) And &H1F) + 1
                    tb6.Text = ((data(6) And &H1F) + 1).ToString
                Else
                    lbl6B.Text = "Bits"
                    NbPDout = ((data(6) And &H1F) + 7) \ 8
                    tb6.Text = (data(6) And &H1F).ToString
                End If
                ' Bytes 7-8 form a 16-bit value and bytes 9-11 a 24-bit value, most significant
                ' byte first; &H01 and &H2C, for example, give 1*256+44 = 300, displayed through
                ' HEX4.
                tb7.Text = "0x" & HEX4(CInt(data(7) * 256 + data(8)))
                tb8.Text = "0x" & HEX6(CInt(data(9) * 256 * 256 + data(10) * 256 + data(11)))
            End If
            ' 251 clears only bit 4, the direct parameter read; the timer restarts once no process
            ' data callback is outstanding either.
            TPDFlags = TPDFlags And 251
            If TPDFlags = 0 Then TimerProcessData.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' clear all input and output fields 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub Clear()
        tbBytes.Text = ""
        tb1.Text = "" : tb2.Text = "" : tb3.Text = "" : tb4.Text = "" : tb5.Text = "" : tb6.Text = "" : tb7.Text = "" : tb8.Text = ""
        tbPDIn.Text = "" : tbPDOut.Text = ""
        ' Index and subindex boxes are reset to "0" rather than emptied, and the stored byte
        ' arrays are dropped so ChangeFormat shows nothing.
        tbReadData.Text = "" : ReadData = Nothing : tbReadSubindex.Text = "0"
        tbWriteData.Text = "" : WriteData = Nothing : tbWriteSubindex.Text = "0"
        tbReadIndex.Text = "0" : tbWriteIndex.Text = "0"
        cbSIO.Checked = False : cbISDU.Checked = False
    End Sub

    ''' <summary>
    ''' write text to the message box with or without time stamp
    ''' </summary>
    ''' <param name="text"></param>
    ''' <param name="WithTimeStamp"></param>
    ''' <remarks></remarks>
    Private Sub WriteToMessageBox(ByVal text As String, ByVal WithTimeStamp As Boolean)
        ' Text is appended and the caret is moved to the end, so the latest line scrolls into
        ' view.
        If WithTimeStamp Then tbMessages.Text &= GetTimeStamp(Now) & " : "
        tbMessages.Text &= text & vbCrLf
        tbMessages.SelectionStart = tbMessages.Text.Length
        tbMessages.ScrollToCaret()
    End Sub

#Region "set SIO Mode and ISDU indicators"
    Private Sub cbISDU_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbISDU.Click
        ' The indicators only reflect device data; if the box toggles itself on a click, this
        ' undoes the toggle, so the state decoded by open1 is kept.
        cbISDU.Checked = Not cbISDU.Checked
    End Sub

    Private Sub cbSIO_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbSIO.Click
        cbSIO.Checked = Not cbSIO.Checked
    End Sub

#End Region

#Region "input checks for Indexed Service addresses"
    ''' <summary>
    ''' An emptied index box is refilled with "0" when focus leaves, because CheckUInteger leaves
    ''' empty text alone.
    ''' </summary>
    Private Sub tbReadIndex_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbReadIndex.Leave
        If tbReadIndex.Text = "" Then tbReadIndex.Text = "0"
    End Sub

    Private Sub tbReadIndex_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbReadIndex.TextChanged
        ' The index is limited to 0..&H7FFF (32767). Any edit also clears the shown read result,
        ' because that result no longer matches the address.
        CheckUInteger(tbReadIndex, &H7FFF)
        tbReadData.Text = ""
    End Sub

    Private Sub tbReadSubindex_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbReadSubindex.Leave
        If tbReadSubindex.Text = "" Then tbReadSubindex.Text = "0"
    End Sub

    Private Sub tbReadSubindex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbReadSubindex.TextChanged
        ' The subindex is limited to 0..&HFF (255), and editing it also clears the shown read
        ' result.
        CheckUInteger(tbReadSubindex, &HFF)
        tbReadData.Text = ""
    End Sub

    Private Sub tbWriteIndex_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbWriteIndex.Leave
        If tbWriteIndex.Text = "" Then tbWriteIndex.Text = "0"
    End Sub

    Private Sub tbWriteIndex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbWriteIndex.TextChanged
        ' The write address has the same limits, and editing it clears the write data box.
        CheckUInteger(tbWriteIndex, &H7FFF)
        tbWriteData.Text = ""
    End Sub

    Private Sub tbWriteSubindex_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbWriteSubindex.Leave
        If tbWriteSubindex.Text = "" Then tbWriteSubindex.Text = "0"
    End Sub

    Private Sub tbWriteSubindex_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbWriteSubindex.TextChanged
        CheckUInteger(tbWriteSubindex, &HFF)
        tbWriteData.Text = ""
    End Sub

    ''' <summary>
    ''' local checking routine for Indexed Service addresses after text changed
    ''' </summary>
    ''' <param name="tb">TextBox with integer</param>
    ''' <param name="max">Maximum Value</param>
    ''' <remarks>Confirm the empty text with "0"</remarks>
    Private Sub CheckUInteger(ByRef tb As TextBox, ByVal max As Integer)
        ' Empty text is accepted here and is filled with "0" only by the Leave handlers. Numeric
        ' text whose rounded value is in range is rewritten as a whole number, so "12.6" becomes
        ' "13". Anything else, such as "-3", "abc" or 40000 for an index, becomes "0".
        If tb.Text <> "" Then
            If IsNumeric(tb.Text) AndAlso (Math.Round(Val(tb.Text)) >= 0 And Math.Round(Val(tb.Text)) <= max) Then
                tb.Text = CInt(Val(tb.Text)).ToString
            Else
                tb.Text = "0"
            End If
        End If
    End Sub

#End Region

#Region "read and write Indexed Service Parameter"

    ''' <summary>
    ''' copy the selected index item to the read index text box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CMSReadIndexClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The index is the text between the square brackets, so "V_ProductName [18]" gives "18";
        ' the subindex is reset, and the read starts at once through cmdRead_Click.
        Dim s As String = CType(sender, ToolStripItem).Text
        s = Mid(s, InStr(s, "[") + 1, InStr(s, "]") - InStr(s, "[") - 1)
        tbReadIndex.Text = s
        tbReadSubindex.Text = "0"
        tbReadData.Text = ""
        cmdRead_Click(Nothing, Nothing)
    End Sub

    ''' <summary>
    ''' copy the selected index item to the write index text box
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub CMSWriteIndexClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The brackets are parsed the same way as for reading, but nothing is sent; the user
        ' enters data and presses the write button.
        Dim s As String = CType(sender, ToolStripItem).Text
        s = Mid(s, InStr(s, "[") + 1, InStr(s, "]") - InStr(s, "[") - 1)
        tbWriteIndex.Text = s
        tbWriteSubindex.Text = "0"
        tbWriteData.Text = ""
    End Sub

    ''' <summary>
    ''' start of Read Request
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdRead_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRead.Click
        ' The text boxes are kept numeric by CheckUInteger and the Leave handlers, and the result
        ' arrives asynchronously in cmdRead_Click1.
        D.DCI.IOL_ReadReq(CInt(tbReadIndex.Text), CInt(tbReadSubindex.Text), AddressOf cmdRead_Click1)
    End Sub

    ''' <summary>
    ''' callback of Read Request
    ''' </summary>
    ''' <param name="Port"></param>
    ''' <param name="Index"></param>
    ''' <param name="subindex"></param>
    ''' <param name="data"></param>
    ''' <param name="IOL_ErrorCode"></param>
    ''' <param name="err"></param>
    ''' <remarks></remarks>
    Private Sub cmdRead_Click1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
        If tbReadData.InvokeRequired Then
            Dim dlg As New D_cmdRead_Click1(AddressOf cmdRead_Click1)
            tbReadData.Invoke(dlg, New Object() {Port, Index, subindex, data, IOL_ErrorCode, err})
        Else
            ' On success the bytes are kept in ReadData and shown in the selected format. On any
            ' error ReadData becomes an empty array, so a later format change shows nothing out of
            ' date.
            If err = CI.eError.NoError Then
                If IOL_ErrorCode = 0 Then
                    ReadData = data
                    tbReadData.Text = DisplayByteString(data, GetFormat(), -1)
                    WriteToMessageBox("IO-Link Read Confirmation", True)
                Else
                    ReadData = New Byte(-1) {}
                    ' GetErrorText resolves the IO-Link error code, and its text is appended only
                    ' if it is not empty.
                    Dim Txt As String = D.GetErrorText(CType(IOL_ErrorCode, UInteger))
                    If Txt <> "" Then Txt = " : " & Txt
                    WriteToMessageBox("IO-Link Error with ReadReq: 0x" & HEX4(IOL_ErrorCode) & Txt, True)
                End If
            Else
                ReadData = New Byte(-1) {}
                WriteToMessageBox("Master communication error with ReadReq: " & err.ToString, True)
            End If
            ' Each completion beeps, whether it succeeded or not.
            Beep()
        End If
    End Sub

    ''' <summary>
    ''' start Write Request
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdWrite_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWrite.Click
        ' The write text is parsed in the currently selected format and kept in WriteData, so
        ' ChangeFormat can re-render it after the format is switched.
        WriteData = GetByteStringInput(tbWriteData.Text, GetFormat)
        D.DCI.IOL_WriteReq(CInt(tbWriteIndex.Text), CInt(tbWriteSubindex.Text), WriteData, AddressOf cmdWrite_Click1)
    End Sub

    ''' <summary>
    ''' callback of Write Request
    ''' </summary>
    ''' <param name="Port"></param>
    ''' <param name="Index"></param>
    ''' <param name="subindex"></param>
    ''' <param name="IOL_ErrorCode"></param>
    ''' <param name="err"></param>
    ''' <remarks></remarks>
    Private Sub cmdWrite_Click1(ByVal Port As UInteger, ByVal Index As Integer, ByVal subindex As Integer, ByRef IOL_ErrorCode As UShort, ByRef err As CI.eError)
        ' Like the other callbacks, this marshals to the UI thread before writing to the message
        ' box.
        If tbReadData.InvokeRequired Then
            Dim dlg As New dlg_cmdWrite_Click1(AddressOf cmdWrite_Click1)
            tbMessages.Invoke(dlg, New Object() {Port, Index, subindex, IOL_ErrorCode, err})
        Else
            If err = CI.eError.NoError Then
                If IOL_ErrorCode = 0 Then
                    WriteToMessageBox("IO-Link Write Req success", True)
                Else
                    Dim Txt As String = D.GetErrorText(CType(IOL_ErrorCode, UInteger))
                    ' Unlike the read callback, this writes the " : " separator even when the
                    ' error text is empty.
                    WriteToMessageBox("IO-Link Error with WriteReq: 0x" & HEX4(IOL_ErrorCode) & " : " & Txt, True)
                End If
            Else
                WriteToMessageBox("Master Communication Error with WriteReq: " & err.ToString, True)
            End If
            Beep()
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Each tick starts one round of asynchronous requests and stops the timer. ViewPDIN, ViewPDOUT
    ''' and open1 clear the bits set in TPDFlags, and whichever finishes last re-enables the timer,
    ''' so rounds never overlap.
    ''' </summary>
    Private Sub TimerProcessData_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProcessData.Tick
        If vActive = False Then Exit Sub
        TimerProcessData.Enabled = False

        TPDFlags = 0
        Select Case D.DCI.IOL_GetCommState
            Case CI.eDeviceConnected.type3WithPD
                ' Each bit is set before its request is issued, so a callback that completes
                ' quickly still finds its bit to clear.
                TPDFlags = TPDFlags Or 1
                D.DCI.IOL_ReadProcessDataInputsReq(AddressOf ViewPDIN)
                TPDFlags = TPDFlags Or 2
                D.DCI.IOL_ReadProcessDataOutputsReq(AddressOf ViewPDOUT)
            ' Without process data, all three process data boxes are emptied.
            Case Else
                tbPDIn.Text = ""
                tbPDOut.Text = ""
                tbWritePDOut.Text = ""
        End Select

        Select Case D.DCI.IOL_GetCommState
            Case CI.eDeviceConnected.type3WithPD, CI.eDeviceConnected.type2NoCOMMNoPD
                ' The direct parameters are read again only while tbBytes is empty, which means no
                ' successful read has filled it yet.
                If tbBytes.Text = "" Then
                    'start reading Direct Parameter
                    TPDFlags = TPDFlags Or 4
                    D.DCI.IOL_ReadReq(0, 0, AddressOf open1)
                End If
        End Select
        EnablePDOut()
        ' If this round started no request, the timer is re-enabled here; otherwise the last
        ' callback does it.
        If TPDFlags = 0 Then TimerProcessData.Enabled = True
    End Sub

    Private Sub ViewPDIN(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
        If tbPDIn.InvokeRequired Then
            Dim dlg As New D_ViewPDIN(AddressOf ViewPDIN)
            tbPDIn.Invoke(dlg, New Object() {ProcessData, err})
        Else
            ' Only the first element is shown. A missing or empty array is reported as no process
            ' data, while invalid data is still shown, followed by a note.
            If IsNothing(ProcessData) = False AndAlso ProcessData.Length > 0 Then
                With ProcessData(0)
                    Dim t As String = ""
                    If Not .PDvalid Then t = "  " & msg("generic_pdinvalid", "invalid")
                    ' If fewer bytes arrived than the NbPDin decoded from the direct parameters, a
                    ' note about the configured length is appended.
                    If .data.Length >= NbPDin Then
                        tbPDIn.Text = DisplayByteString(.data, eFormat.hex, NbPDin) & t
                    Else
                        tbPDIn.Text = DisplayByteString(.data, eFormat.hex, NbPDin) & t
                        If tbPDIn.Text <> "" Then tbPDIn.Text &= " "
                        tbPDIn.Text &= msg("Generic_LowPD", "number of configured bytes too low")
                    End If
                End With
            Else
                tbPDIn.Text = msg("Generic_NoPD", "no process data available")
            End If
            ' 254 clears only bit 1.
            TPDFlags = TPDFlags And 254
            If TPDFlags = 0 Then TimerProcessData.Enabled = True
        End If
    End Sub

    Private Sub ViewPDOUT(ByRef ProcessData() As CI.clsProcessData, ByRef err As CI.eError)
        If tbPDOut.InvokeRequired Then
            Dim dlg As New D_ViewPDOUT(AddressOf ViewPDOUT)
            tbPDOut.Invoke(dlg, New Object() {ProcessData, err})
        Else
            If IsNothing(ProcessData) = False AndAlso ProcessData.Length > 0 Then
                With ProcessData(0)
                    ' At most NbPDout bytes are shown; if fewer arrived, the received bytes are
                    ' shown with a note added.
                    If .data.Length >= NbPDout Then
                        tbPDOut.Text = DisplayByteString(.data, eFormat.hex, NbPDout)
                    Else
                        tbPDOut.Text = DisplayByteString(.data, eFormat.hex, .data.Length)
                        If tbPDOut.Text <> "" Then tbPDOut.Text &= " "
                        tbPDOut.Text &= msg("Generic_LowPD", "less number of process data")
                    End If
                End With
            Else
                tbPDOut.Text = msg("Generic_NoPD", "no process data available")
            End If
            ' 253 clears only bit 2.
            TPDFlags = TPDFlags And 253
            If TPDFlags = 0 Then TimerProcessData.Enabled = True
        End If
    End Sub

    Private Sub chkHex_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHex.CheckedChanged
        ' Only the box that became checked acts. SetFormat unchecks the others, and their handlers
        ' then see Checked = False and do nothing.
        If chkHex.Checked Then
            SetFormat(eFormat.hex)
            ChangeFormat()
        End If
    End Sub

    Private Sub chkDec_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDec.CheckedChanged
        If chkDec.Checked Then
            SetFormat(eFormat.dec)
            ChangeFormat()
        End If
    End Sub

    Private Sub chkChr_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChr.CheckedChanged
        If chkChr.Checked Then
            SetFormat(eFormat.char)
            ChangeFormat()
        End If
    End Sub

#Region "change the display format for Direct Parameter and Indexed Services"

    Private Sub ChangeFormat()
        ' This re-renders the stored byte arrays rather than the box text, so switching between
        ' hex, dec and char never reparses the user's text.
        tbReadData.Text = DisplayByteString(ReadData, GetFormat, -1)
        tbWriteData.Text = DisplayByteString(WriteData, GetFormat, -1)
    End Sub
#End Region

#Region "Message Box"

    Private Sub cmdWritePDOut_Click1(ByVal Port As UInteger, ByRef err As CI.eError)

    End Sub

    Private Sub CMSMessageBox_Clear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CMSMessageBox_Clear.Click
        tbMessages.Text = ""
    End Sub
#End Region

    ''' <summary>
    ''' click on Write PD output button starts writing of Process Data Output
    ''' if the output format does not match the port mode, fill the input with 0 values
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub cmdWritePDOut_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdWritePDOut.Click
        Dim s As String = ""
        ' The value to write defaults to the current process data output when its display starts
        ' with two decimal digits. Otherwise zero bytes matching the decoded output length are
        ' built; 12 bits gives "00 00", and 3 bytes gives "00 00 00".
        If IsNumeric(Mid(tbPDOut.Text, 1, 2)) Then
            s = tbPDOut.Text
        ElseIf tb6.Text = "" Then
            s = ""
        ElseIf lbl6B.Text = "Bits" Then
            If Val(tb6.Text) <= 8 Then
                s = "00"
            Else
                s = "00 00"
            End If
        Else
            For i As Integer = 0 To CInt(Val(tb6.Text)) - 1
                s &= "00"
                If i < CInt(Val(tb6.Text)) - 1 Then s &= " "
            Next
        End If
        Dim v As String = tbWritePDOut.Text
        ' This default is used and shown only when the write box is empty, so a typed value always
        ' takes precedence.
        If v = "" Then
            v = s
            tbWritePDOut.Text = s
        End If
        ' The value is always parsed as hex, whatever display format is selected.
        Dim b() As Byte = GetByteStringInput(v, eFormat.hex)
        D.DCI.IOL_WriteProcessDataOutputsReq(b, AddressOf Me.cmdWritePDOut_Click1)
    End Sub

    Private Sub tbWritePDOut_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbWritePDOut.KeyPress
        ' Pressing Enter in the output box writes the value the same way the button does.
        If e.KeyChar = Chr(13) Then cmdWritePDOut_Click(Nothing, Nothing)
    End Sub

#End Region

End Class
