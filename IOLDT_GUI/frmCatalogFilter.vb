' Lets the user edit catalog filter settings on a working copy and write them back only on Apply.
' Open copies the caller's settings into vUIInfo and fills the controls through SetDisplay and
' ReadListUI. Each handler then updates vUIInfo and recomputes the cbDefault box. Apply copies
' vUIInfo back into the caller's object, while Cancel only hides the form. The DoNothing flag
' stops handlers from reacting to control changes that the code makes itself, so Open must run
' before the form is used.
Option Strict On
Imports IOLDT_C.modCommon
Imports IOLDT_C

Public Class frmCatalogFilter
    ''' <summary>
    ''' Working copy that the controls edit; each call to Open replaces it.
    ''' </summary>
    Private vUIInfo As ucCatalog_clsUIInfo
    ''' <summary>
    ''' The caller's settings object, written only by cmdApply_Click.
    ''' </summary>
    Private rUIInfo As ucCatalog_clsUIInfo
    ''' <summary>
    ''' Starts True, so control events raised before Open has filled the form are ignored.
    ''' </summary>
    Private DoNothing As Boolean = True

    'Events sorted
    'general events
    'events for Vendor list
    'events for Device list
    'events for buttons

    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    'general events
    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    Private vMCtg As CatalogUIInterface, vDCtg As CatalogUIInterface

    Private Sub frmCatalogFilter_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Texts.SetLanguage(Me)
    End Sub
    Friend Sub Open(ByRef UIInfo As ucCatalog_clsUIInfo, ByRef MCtg As CatalogUIInterface, ByRef DCtg As CatalogUIInterface)
        vMCtg = MCtg : vDCtg = DCtg
        rUIInfo = UIInfo
        ' The copy is built over the same catalog interfaces and then filled from the caller's
        ' object, so Cancel leaves rUIInfo unchanged.
        vUIInfo = New ucCatalog_clsUIInfo(vMCtg, vDCtg)
        rUIInfo.CopyCatalogUIInfoTo(vUIInfo)
        vUIInfo.ReadLists()
        SetDisplay()
    End Sub
    Private Sub SetDisplay()
        ' Raising the guard keeps the programmatic Items.Add, SetItemChecked and Checked changes
        ' below from feeding back into vUIInfo; it is cleared at the end even if a caller had
        ' raised it.
        DoNothing = True
        ReadListUI(ucCatalog_clsUIInfo.eListType.DeviceVendor, vUIInfo.DeviceVendor, Me.cbDevicesAll, Me.CLBDeviceVendor)
        ReadListUI(ucCatalog_clsUIInfo.eListType.MasterVendor, vUIInfo.MasterVendor, Me.cbMasterAll, Me.CLBMasterVendor)
        ReadListUI(ucCatalog_clsUIInfo.eListType.DeviceTechnology, vUIInfo.DeviceTechnology, Me.cbDeviceTechnologyAll, Me.CLBDeviceTechnology)
        ReadListUI(ucCatalog_clsUIInfo.eListType.Fieldbus, vUIInfo.Fieldbus, Me.cbFieldbusAll, Me.CLBFieldbus)
        ' Index 0 of cbSortBy means not sorted by fieldbus and index 1 means sorted by fieldbus,
        ' matching cbSortBy_SelectedIndexChanged.
        If vUIInfo.SortByFieldbus = True Then Me.cbSortBy.SelectedIndex = 1 Else Me.cbSortBy.SelectedIndex = 0

        Me.cbIODDRevision.Items.Clear()
        Me.cbIODDRevision.Items.Add(msg("MSG_ALL", "all"))
        Me.cbIODDRevision.Items.Add("V1.0.1")
        Me.cbIODDRevision.Items.Add("V1.1")
        ' Item order all, V1.0.1, V1.1 must match the index mapping in
        ' cbIODDRevision_SelectedIndexChanged, which runs here and writes the same value back
        ' before checking the guard.
        Me.cbIODDRevision.SelectedIndex = vUIInfo.IODDRevision
        Me.tbSearchDevices.Text = vUIInfo.DeviceSearchText
        Me.chkShowAllSupportedMasters.Checked = vUIInfo.ShowAllSupportedMasters
        Me.cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub ReadListUI(ByVal ListType As ucCatalog_clsUIInfo.eListType, ByRef ListElement() As ucCatalog_clsUIInfo.sListElement, _
                                ByRef CHK As CheckBox, ByRef CLB As CheckedListBox)
        ' The "all" box ends checked only if every element is selected, so an empty list leaves it
        ' checked; with three vendors and one unselected it is unchecked.
        Dim vSelectAll As Boolean = True
        '
        CLB.Items.Clear()
        For i As Integer = 0 To ListElement.Length - 1
            If ListElement(i).selected = False Then vSelectAll = False
            ' List item i mirrors array element i, which the select-all and ItemCheck handlers
            ' rely on when they index by position.
            CLB.Items.Add(ListElement(i).Name, ListElement(i).selected)
        Next
        '
        CHK.Checked = vSelectAll
    End Sub

    Private Sub cbMasterAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbMasterAll.CheckedChanged
        If DoNothing Then Exit Sub
        ' The guard keeps the ItemCheck handler from firing for each SetItemChecked below and from
        ' unchecking cbMasterAll partway through the loop.
        DoNothing = True
        For i As Integer = 0 To vUIInfo.MasterVendor.Length - 1
            vUIInfo.MasterVendor(i).selected = Me.cbMasterAll.Checked
            CLBMasterVendor.SetItemChecked(i, Me.cbMasterAll.Checked)
        Next
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub cbDevicesAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDevicesAll.CheckedChanged
        If DoNothing Then Exit Sub
        DoNothing = True
        For i As Integer = 0 To vUIInfo.DeviceVendor.Length - 1
            vUIInfo.DeviceVendor(i).selected = Me.cbDevicesAll.Checked
            CLBDeviceVendor.SetItemChecked(i, Me.cbDevicesAll.Checked)
        Next
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub cbDeviceTechnologyAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDeviceTechnologyAll.CheckedChanged
        If DoNothing Then Exit Sub
        DoNothing = True
        For i As Integer = 0 To vUIInfo.DeviceTechnology.Length - 1
            vUIInfo.DeviceTechnology(i).selected = Me.cbDeviceTechnologyAll.Checked
            CLBDeviceTechnology.SetItemChecked(i, Me.cbDeviceTechnologyAll.Checked)
        Next
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub cbFieldbusAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbFieldbusAll.CheckedChanged
        If DoNothing Then Exit Sub
        DoNothing = True
        For i As Integer = 0 To vUIInfo.Fieldbus.Length - 1
            vUIInfo.Fieldbus(i).selected = Me.cbFieldbusAll.Checked
            CLBFieldbus.SetItemChecked(i, Me.cbFieldbusAll.Checked)
        Next
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub


    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    'events for Vendor list
    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub CLBDeviceVendor_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CLBDeviceVendor.ItemCheck
        ' ItemCheck fires before the new state is applied, so e.CurrentValue holds the old state;
        ' Checked here means the item is being unchecked.
        If DoNothing Then Exit Sub
        DoNothing = True
        If e.CurrentValue = CheckState.Checked Then
            vUIInfo.DeviceVendor(e.Index).selected = False
            ' Unchecking any item clears the "all" box, but checking the last unchecked item does
            ' not set it again.
            cbDevicesAll.Checked = False
        Else
            vUIInfo.DeviceVendor(e.Index).selected = True
        End If
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub CLBMasterVendor_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CLBMasterVendor.ItemCheck
        If DoNothing Then Exit Sub
        DoNothing = True
        If e.CurrentValue = CheckState.Checked Then
            vUIInfo.MasterVendor(e.Index).selected = False
            cbMasterAll.Checked = False
        Else
            vUIInfo.MasterVendor(e.Index).selected = True
        End If
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub CLBDeviceTechnology_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CLBDeviceTechnology.ItemCheck
        If DoNothing Then Exit Sub
        DoNothing = True
        If e.CurrentValue = CheckState.Checked Then
            vUIInfo.DeviceTechnology(e.Index).selected = False
            cbDeviceTechnologyAll.Checked = False
        Else
            vUIInfo.DeviceTechnology(e.Index).selected = True
        End If
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub CLBFieldbus_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles CLBFieldbus.ItemCheck
        If DoNothing Then Exit Sub
        DoNothing = True
        If e.CurrentValue = CheckState.Checked Then
            vUIInfo.Fieldbus(e.Index).selected = False
            cbFieldbusAll.Checked = False
        Else
            vUIInfo.Fieldbus(e.Index).selected = True
        End If
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
    Private Sub cbSortBy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbSortBy.SelectedIndexChanged
        If DoNothing Then Exit Sub
        ' Any index other than 0 turns fieldbus sorting on.
        If cbSortBy.SelectedIndex = 0 Then
            vUIInfo.SortByFieldbus = False
        Else
            vUIInfo.SortByFieldbus = True
        End If
        DoNothing = True
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    'events for Device list
    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub tbSearchDevices_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbSearchDevices.TextChanged
        ' There is no guard check here, so during SetDisplay this writes the same text back into
        ' vUIInfo.
        vUIInfo.DeviceSearchText = Me.tbSearchDevices.Text
        DoNothing = True
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub

    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    'events for buttons
    '/////////////////////////////////////////////////////////////////////////////////////////////////////
    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Edits stay in vUIInfo and are discarded at the next Open because rUIInfo is never
        ' written.
        Me.Hide()
    End Sub
    Private Sub cbDefault_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbDefault.CheckedChanged
        If DoNothing Then Exit Sub
        ' The box can only end up checked. If the user unchecks it, this sets it back to True and
        ' the re-raised event takes the Else branch. That branch resets vUIInfo to defaults and
        ' redisplays it, and SetDisplay sets the box again from CheckDefault.
        If Me.cbDefault.Checked = False Then
            Me.cbDefault.Checked = True
        Else
            vUIInfo.SetToDefault()
            SetDisplay()
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Copies the edited settings into the caller's object; the result of CheckDefault below is
        ' not used here.
        vUIInfo.CopyCatalogUIInfoTo(rUIInfo)
        rUIInfo.CheckDefault()
        Me.Hide()
    End Sub

    Private Sub chkShowAllSupportedMasters_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkShowAllSupportedMasters.CheckedChanged
        If DoNothing Then Exit Sub
        ' Only user changes reach this line, because SetDisplay sets the box while the guard is
        ' raised.
        vUIInfo.ShowAllSupportedMasters = chkShowAllSupportedMasters.Checked
        DoNothing = True
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub

    Private Sub cbIODDRevision_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbIODDRevision.SelectedIndexChanged
        ' The mapping runs before the guard check, so vUIInfo follows the combo box even while
        ' SetDisplay is filling it.
        Select Case cbIODDRevision.SelectedIndex
            Case 0
                vUIInfo.IODDRevision = ucCatalog_clsUIInfo.eIODDRevision.all
            Case 1
                vUIInfo.IODDRevision = ucCatalog_clsUIInfo.eIODDRevision.V101
            Case 2
                vUIInfo.IODDRevision = ucCatalog_clsUIInfo.eIODDRevision.V11
        End Select
        If DoNothing Then Exit Sub
        DoNothing = True
        cbDefault.Checked = vUIInfo.CheckDefault()
        DoNothing = False
    End Sub
End Class
