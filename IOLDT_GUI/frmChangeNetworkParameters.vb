' A dialog for editing a discovered master's IP address, subnet mask and, for PROFINET masters,
' station name. Open must run first: it stores the master, the catalog and the UDP link, and fills
' the boxes. Change, or Enter in an edit box, sends the new values as a broadcast set request and
' starts a timeout timer. Either the reply callback or the timer then hides the form, and the
' caller reads NetworkParametersChanged.
Imports IOLDT_C.modCommon
Imports IOLDT_CI
Imports IOLDT_CI.CI
Imports System.Windows.Forms

Public Class frmChangeNetworkParameters
    ''' <summary>
    ''' Holds the values as discovered. cmdChange_Click compares the edits against them, so it must
    ''' be set by Open before Change can run.
    ''' </summary>
    Dim vSelectedMaster As CI_LLI.clsMasterDiscoveryGet
    Dim MCtg_BL As IOLDT_MC.MasterCatalogBLInterface
    Dim LLI_UDP As CI_LLI
    ''' <summary>
    ''' Reset by Open, set by cmdChange_Click, and cleared again only by a reply that carries an
    ''' error.
    ''' </summary>
    Dim vNetworkParametersChanged As Boolean = False


    Public Sub Open(ByRef SelectedMaster As CI_LLI.clsMasterDiscoveryGet, ByRef pMCtg_BL As IOLDT_MC.MasterCatalogBLInterface, ByRef pLLI_UDP As CI_LLI)
        vNetworkParametersChanged = False

        vSelectedMaster = SelectedMaster
        MCtg_BL = pMCtg_BL
        LLI_UDP = pLLI_UDP

        tbMAC.Text = vSelectedMaster.MACAddress
        tbIP.Text = vSelectedMaster.IPAddress
        tbSubnetMask.Text = vSelectedMaster.SubnetMask
        tbStationName.Text = vSelectedMaster.NameOfStation

        Dim ctypfnd As IOLDT_MC.clsMasterType

        ' Looked up by vendor and device ID. A Nothing result leaves the type box blank and the
        ' station name hidden.
        ctypfnd = MCtg_BL.GetMasterType(vSelectedMaster.VendorID, vSelectedMaster.DeviceID)

        ' If no master type is found, the station name is hidden, so WriteNetworkName is False.
        tbMasterType.Text = ""
        tbStationName.Visible = False
        lblStationName.Visible = False
        If Not IsNothing(ctypfnd) Then
            ' Only the PNIO profile shows the station name, and that visibility later becomes
            ' WriteNetworkName in the request.
            If (ctypfnd.FieldbusInterface.type = IOLDT_C.modCommNetProfile.eFBCommNetProfile.cComNetProfPNIO) Then
                tbStationName.Visible = True
                lblStationName.Visible = True
            Else
                tbStationName.Visible = False
                lblStationName.Visible = False
            End If

            tbMasterType.Text = ctypfnd.GetDeviceName
        End If

    End Sub

    ReadOnly Property NetworkParametersChanged As Boolean
        Get
            Return vNetworkParametersChanged
        End Get
    End Property


    ''' <summary>
    ''' Enter acts as a click on Change; the null sender and args are never read there.
    ''' </summary>
    Private Sub tbStationName_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbStationName.KeyPress
        If Not (e.KeyChar = vbCr) Then
            Exit Sub
        End If
        cmdChange_Click(Nothing, Nothing)
    End Sub

    Private Sub tbIP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbIP.KeyPress
        If Not (e.KeyChar = vbCr) Then
            Exit Sub
        End If
        cmdChange_Click(Nothing, Nothing)
    End Sub

    Private Sub tbSubnetMask_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSubnetMask.KeyPress
        If Not (e.KeyChar = vbCr) Then
            Exit Sub
        End If
        cmdChange_Click(Nothing, Nothing)
    End Sub

    Private Sub tbStationName_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbStationName.TextChanged

    End Sub

    Private Sub tbIP_TextChanged(sender As Object, e As EventArgs) Handles tbIP.TextChanged

    End Sub

    Private Sub tbSubnetMask_TextChanged(sender As Object, e As EventArgs) Handles tbSubnetMask.TextChanged

    End Sub

    Private Sub cmdChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdChange.Click
        vNetworkParametersChanged = Not (tbIP.Text = vSelectedMaster.IPAddress) Or Not (tbSubnetMask.Text = vSelectedMaster.SubnetMask) _
                Or Not (tbStationName.Text = vSelectedMaster.NameOfStation)

        If vNetworkParametersChanged Then

            Dim vNewMasterDiscoverySet As New CI_LLI.clsMasterDiscoverySet

            vNewMasterDiscoverySet.DHCPenabled = False
            vNewMasterDiscoverySet.MACAddress = vSelectedMaster.MACAddress
            vNewMasterDiscoverySet.IPAddress = tbIP.Text
            vNewMasterDiscoverySet.NetworkMask = tbSubnetMask.Text
            vNewMasterDiscoverySet.NetworkName = tbStationName.Text
            vNewMasterDiscoverySet.WriteNetworkName = tbStationName.Visible

            ' Started before sending so that a missing reply still ends the wait through
            ' TimerTimeout_Tick.
            TimerTimeout.Enabled = True

            ' Sent to the broadcast address rather than either IP. The reply goes to
            ' cmdChange_Click1.
            LLI_UDP.LLI_MasterDiscoverySetReq("255.255.255.255", vNewMasterDiscoverySet, AddressOf cmdChange_Click1)

        End If

    End Sub

    Private Delegate Sub dlg_cmdChange_Click1(CommRef As String, ByRef err As eError)

    Private Sub cmdChange_Click1(CommRef As String, ByRef err As eError)
        ' The reply may arrive off the UI thread, so the call is re-run on it before the timer and
        ' form are touched.
        If Me.InvokeRequired Then
            Me.Invoke(New dlg_cmdChange_Click1(AddressOf cmdChange_Click1), CommRef, err)
        Else
            ' Any reply ends the wait and hides the form; one with an error changed nothing.
            TimerTimeout.Enabled = False
            If err <> eError.NoError Then vNetworkParametersChanged = False

            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Hides without sending, and the flag keeps whatever value it already had.
    ''' </summary>
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Hide()
    End Sub

    Private Sub TimerTimeout_Tick(sender As Object, e As EventArgs) Handles TimerTimeout.Tick
        ' Stopped first so the message shows once. The flag keeps the value cmdChange_Click set.
        TimerTimeout.Enabled = False

        MsgBox(msg("TimeOutChangeNetworkParam", "Timeout Error"), MsgBoxStyle.Critical, cTitel)

        Me.Hide()

    End Sub

End Class
