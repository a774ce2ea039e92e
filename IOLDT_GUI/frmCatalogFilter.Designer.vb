<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCatalogFilter
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCatalogFilter))
        Me.TP = New System.Windows.Forms.TabControl
        Me.TPDevice = New System.Windows.Forms.TabPage
        Me.cbIODDRevision = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbDeviceTechnologyAll = New System.Windows.Forms.CheckBox
        Me.CLBDeviceTechnology = New System.Windows.Forms.CheckedListBox
        Me.lblSearchDevices = New System.Windows.Forms.Label
        Me.tbSearchDevices = New System.Windows.Forms.TextBox
        Me.cbDevicesAll = New System.Windows.Forms.CheckBox
        Me.CLBDeviceVendor = New System.Windows.Forms.CheckedListBox
        Me.TPMaster = New System.Windows.Forms.TabPage
        Me.chkShowAllSupportedMasters = New System.Windows.Forms.CheckBox
        Me.cbFieldbusAll = New System.Windows.Forms.CheckBox
        Me.CLBFieldbus = New System.Windows.Forms.CheckedListBox
        Me.cbSortBy = New System.Windows.Forms.ComboBox
        Me.cbMasterAll = New System.Windows.Forms.CheckBox
        Me.CLBMasterVendor = New System.Windows.Forms.CheckedListBox
        Me.cmdApply = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cbDefault = New System.Windows.Forms.CheckBox
        Me.TP.SuspendLayout()
        Me.TPDevice.SuspendLayout()
        Me.TPMaster.SuspendLayout()
        Me.SuspendLayout()
        '
        'TP
        '
        Me.TP.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TP.Controls.Add(Me.TPDevice)
        Me.TP.Controls.Add(Me.TPMaster)
        Me.TP.Location = New System.Drawing.Point(0, 0)
        Me.TP.Name = "TP"
        Me.TP.SelectedIndex = 0
        Me.TP.Size = New System.Drawing.Size(649, 379)
        Me.TP.TabIndex = 0
        '
        'TPDevice
        '
        Me.TPDevice.Controls.Add(Me.cbIODDRevision)
        Me.TPDevice.Controls.Add(Me.Label1)
        Me.TPDevice.Controls.Add(Me.cbDeviceTechnologyAll)
        Me.TPDevice.Controls.Add(Me.CLBDeviceTechnology)
        Me.TPDevice.Controls.Add(Me.lblSearchDevices)
        Me.TPDevice.Controls.Add(Me.tbSearchDevices)
        Me.TPDevice.Controls.Add(Me.cbDevicesAll)
        Me.TPDevice.Controls.Add(Me.CLBDeviceVendor)
        Me.TPDevice.Location = New System.Drawing.Point(4, 22)
        Me.TPDevice.Name = "TPDevice"
        Me.TPDevice.Padding = New System.Windows.Forms.Padding(3)
        Me.TPDevice.Size = New System.Drawing.Size(641, 353)
        Me.TPDevice.TabIndex = 0
        Me.TPDevice.Text = "Devices"
        Me.TPDevice.UseVisualStyleBackColor = True
        '
        'cbIODDRevision
        '
        Me.cbIODDRevision.FormattingEnabled = True
        Me.cbIODDRevision.Location = New System.Drawing.Point(118, 6)
        Me.cbIODDRevision.Name = "cbIODDRevision"
        Me.cbIODDRevision.Size = New System.Drawing.Size(96, 21)
        Me.cbIODDRevision.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(8, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(78, 13)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "IODD Revision"
        '
        'cbDeviceTechnologyAll
        '
        Me.cbDeviceTechnologyAll.AutoSize = True
        Me.cbDeviceTechnologyAll.Location = New System.Drawing.Point(326, 40)
        Me.cbDeviceTechnologyAll.Name = "cbDeviceTechnologyAll"
        Me.cbDeviceTechnologyAll.Size = New System.Drawing.Size(167, 17)
        Me.cbDeviceTechnologyAll.TabIndex = 5
        Me.cbDeviceTechnologyAll.Text = "Select all device technologies"
        Me.cbDeviceTechnologyAll.UseVisualStyleBackColor = True
        '
        'CLBDeviceTechnology
        '
        Me.CLBDeviceTechnology.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CLBDeviceTechnology.FormattingEnabled = True
        Me.CLBDeviceTechnology.Location = New System.Drawing.Point(324, 63)
        Me.CLBDeviceTechnology.Name = "CLBDeviceTechnology"
        Me.CLBDeviceTechnology.ScrollAlwaysVisible = True
        Me.CLBDeviceTechnology.Size = New System.Drawing.Size(310, 259)
        Me.CLBDeviceTechnology.TabIndex = 4
        '
        'lblSearchDevices
        '
        Me.lblSearchDevices.AutoSize = True
        Me.lblSearchDevices.Location = New System.Drawing.Point(390, 10)
        Me.lblSearchDevices.Name = "lblSearchDevices"
        Me.lblSearchDevices.Size = New System.Drawing.Size(41, 13)
        Me.lblSearchDevices.TabIndex = 3
        Me.lblSearchDevices.Text = "Search"
        '
        'tbSearchDevices
        '
        Me.tbSearchDevices.Location = New System.Drawing.Point(455, 7)
        Me.tbSearchDevices.Name = "tbSearchDevices"
        Me.tbSearchDevices.Size = New System.Drawing.Size(179, 20)
        Me.tbSearchDevices.TabIndex = 2
        '
        'cbDevicesAll
        '
        Me.cbDevicesAll.AutoSize = True
        Me.cbDevicesAll.Location = New System.Drawing.Point(11, 40)
        Me.cbDevicesAll.Name = "cbDevicesAll"
        Me.cbDevicesAll.Size = New System.Drawing.Size(145, 17)
        Me.cbDevicesAll.TabIndex = 1
        Me.cbDevicesAll.Text = "Select all device vendors"
        Me.cbDevicesAll.UseVisualStyleBackColor = True
        '
        'CLBDeviceVendor
        '
        Me.CLBDeviceVendor.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.CLBDeviceVendor.FormattingEnabled = True
        Me.CLBDeviceVendor.Location = New System.Drawing.Point(8, 63)
        Me.CLBDeviceVendor.Name = "CLBDeviceVendor"
        Me.CLBDeviceVendor.ScrollAlwaysVisible = True
        Me.CLBDeviceVendor.Size = New System.Drawing.Size(310, 259)
        Me.CLBDeviceVendor.TabIndex = 0
        '
        'TPMaster
        '
        Me.TPMaster.Controls.Add(Me.chkShowAllSupportedMasters)
        Me.TPMaster.Controls.Add(Me.cbFieldbusAll)
        Me.TPMaster.Controls.Add(Me.CLBFieldbus)
        Me.TPMaster.Controls.Add(Me.cbSortBy)
        Me.TPMaster.Controls.Add(Me.cbMasterAll)
        Me.TPMaster.Controls.Add(Me.CLBMasterVendor)
        Me.TPMaster.Location = New System.Drawing.Point(4, 22)
        Me.TPMaster.Name = "TPMaster"
        Me.TPMaster.Padding = New System.Windows.Forms.Padding(3)
        Me.TPMaster.Size = New System.Drawing.Size(641, 353)
        Me.TPMaster.TabIndex = 1
        Me.TPMaster.Text = "Master"
        Me.TPMaster.UseVisualStyleBackColor = True
        '
        'chkShowAllSupportedMasters
        '
        Me.chkShowAllSupportedMasters.AutoSize = True
        Me.chkShowAllSupportedMasters.Location = New System.Drawing.Point(138, 8)
        Me.chkShowAllSupportedMasters.Name = "chkShowAllSupportedMasters"
        Me.chkShowAllSupportedMasters.Size = New System.Drawing.Size(155, 17)
        Me.chkShowAllSupportedMasters.TabIndex = 13
        Me.chkShowAllSupportedMasters.Text = "Show all supported masters"
        Me.chkShowAllSupportedMasters.UseVisualStyleBackColor = True
        '
        'cbFieldbusAll
        '
        Me.cbFieldbusAll.AutoSize = True
        Me.cbFieldbusAll.Location = New System.Drawing.Point(325, 42)
        Me.cbFieldbusAll.Name = "cbFieldbusAll"
        Me.cbFieldbusAll.Size = New System.Drawing.Size(127, 17)
        Me.cbFieldbusAll.TabIndex = 12
        Me.cbFieldbusAll.Text = "Select all field busses"
        Me.cbFieldbusAll.UseVisualStyleBackColor = True
        '
        'CLBFieldbus
        '
        Me.CLBFieldbus.FormattingEnabled = True
        Me.CLBFieldbus.Location = New System.Drawing.Point(322, 65)
        Me.CLBFieldbus.Name = "CLBFieldbus"
        Me.CLBFieldbus.ScrollAlwaysVisible = True
        Me.CLBFieldbus.Size = New System.Drawing.Size(310, 259)
        Me.CLBFieldbus.TabIndex = 11
        '
        'cbSortBy
        '
        Me.cbSortBy.FormattingEnabled = True
        Me.cbSortBy.Items.AddRange(New Object() {"Sort by vendor", "Sort by field bus"})
        Me.cbSortBy.Location = New System.Drawing.Point(8, 6)
        Me.cbSortBy.Name = "cbSortBy"
        Me.cbSortBy.Size = New System.Drawing.Size(112, 21)
        Me.cbSortBy.TabIndex = 10
        Me.cbSortBy.Text = "Sort by vendor"
        '
        'cbMasterAll
        '
        Me.cbMasterAll.AutoSize = True
        Me.cbMasterAll.Location = New System.Drawing.Point(11, 42)
        Me.cbMasterAll.Name = "cbMasterAll"
        Me.cbMasterAll.Size = New System.Drawing.Size(144, 17)
        Me.cbMasterAll.TabIndex = 7
        Me.cbMasterAll.Text = "Select all master vendors"
        Me.cbMasterAll.UseVisualStyleBackColor = True
        '
        'CLBMasterVendor
        '
        Me.CLBMasterVendor.FormattingEnabled = True
        Me.CLBMasterVendor.Location = New System.Drawing.Point(8, 65)
        Me.CLBMasterVendor.Name = "CLBMasterVendor"
        Me.CLBMasterVendor.ScrollAlwaysVisible = True
        Me.CLBMasterVendor.Size = New System.Drawing.Size(310, 259)
        Me.CLBMasterVendor.TabIndex = 6
        '
        'cmdApply
        '
        Me.cmdApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdApply.Location = New System.Drawing.Point(537, 385)
        Me.cmdApply.Name = "cmdApply"
        Me.cmdApply.Size = New System.Drawing.Size(99, 24)
        Me.cmdApply.TabIndex = 5
        Me.cmdApply.Text = "apply"
        Me.cmdApply.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(432, 385)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(99, 24)
        Me.cmdCancel.TabIndex = 6
        Me.cmdCancel.Text = "cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cbDefault
        '
        Me.cbDefault.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cbDefault.AutoSize = True
        Me.cbDefault.Location = New System.Drawing.Point(326, 388)
        Me.cbDefault.Name = "cbDefault"
        Me.cbDefault.Size = New System.Drawing.Size(68, 17)
        Me.cbDefault.TabIndex = 7
        Me.cbDefault.Text = "is default"
        Me.cbDefault.UseVisualStyleBackColor = True
        '
        'frmCatalogFilter
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(648, 417)
        Me.ControlBox = False
        Me.Controls.Add(Me.cbDefault)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdApply)
        Me.Controls.Add(Me.TP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmCatalogFilter"
        Me.ShowIcon = False
        Me.Text = "Catalog Filter"
        Me.TP.ResumeLayout(False)
        Me.TPDevice.ResumeLayout(False)
        Me.TPDevice.PerformLayout()
        Me.TPMaster.ResumeLayout(False)
        Me.TPMaster.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TP As System.Windows.Forms.TabControl
    Friend WithEvents TPDevice As System.Windows.Forms.TabPage
    Friend WithEvents TPMaster As System.Windows.Forms.TabPage
    Friend WithEvents CLBDeviceVendor As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdApply As System.Windows.Forms.Button
    Friend WithEvents lblSearchDevices As System.Windows.Forms.Label
    Friend WithEvents tbSearchDevices As System.Windows.Forms.TextBox
    Friend WithEvents cbDevicesAll As System.Windows.Forms.CheckBox
    Friend WithEvents cbSortBy As System.Windows.Forms.ComboBox
    Friend WithEvents cbMasterAll As System.Windows.Forms.CheckBox
    Friend WithEvents CLBMasterVendor As System.Windows.Forms.CheckedListBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents CLBDeviceTechnology As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbDeviceTechnologyAll As System.Windows.Forms.CheckBox
    Friend WithEvents CLBFieldbus As System.Windows.Forms.CheckedListBox
    Friend WithEvents cbFieldbusAll As System.Windows.Forms.CheckBox
    Friend WithEvents cbIODDRevision As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkShowAllSupportedMasters As System.Windows.Forms.CheckBox
    Friend WithEvents cbDefault As System.Windows.Forms.CheckBox
End Class
