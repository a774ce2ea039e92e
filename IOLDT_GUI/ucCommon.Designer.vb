<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCommon
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.GBCommands = New System.Windows.Forms.GroupBox()
        Me.cmdOperate = New System.Windows.Forms.Button()
        Me.cmdDSStore = New System.Windows.Forms.Button()
        Me.GBIODD = New System.Windows.Forms.GroupBox()
        Me.lblIODD = New System.Windows.Forms.Label()
        Me.tbIODD = New System.Windows.Forms.TextBox()
        Me.lblIODDRevision = New System.Windows.Forms.Label()
        Me.tbIODDRevision = New System.Windows.Forms.TextBox()
        Me.lblIODDDate = New System.Windows.Forms.Label()
        Me.tbIODDDate = New System.Windows.Forms.TextBox()
        Me.GBConnection = New System.Windows.Forms.GroupBox()
        Me.DGVConnection = New System.Windows.Forms.DataGridView()
        Me.Nb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.wireName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.func = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.color = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbConnectionDescription = New System.Windows.Forms.TextBox()
        Me.lblConnectionDescription = New System.Windows.Forms.Label()
        Me.PBConnection = New System.Windows.Forms.PictureBox()
        Me.GBOverview = New System.Windows.Forms.GroupBox()
        Me.lblMinCycleTime = New System.Windows.Forms.Label()
        Me.PBDevice = New System.Windows.Forms.PictureBox()
        Me.PBVendor = New System.Windows.Forms.PictureBox()
        Me.lblIOLRevision = New System.Windows.Forms.Label()
        Me.tbVendorURL = New System.Windows.Forms.TextBox()
        Me.lblVendorURL = New System.Windows.Forms.Label()
        Me.lblVendorText = New System.Windows.Forms.Label()
        Me.tbVendorText = New System.Windows.Forms.TextBox()
        Me.tbDescription = New System.Windows.Forms.TextBox()
        Me.lblDescription = New System.Windows.Forms.Label()
        Me.tbSIOmode = New System.Windows.Forms.TextBox()
        Me.lblSIOmode = New System.Windows.Forms.Label()
        Me.tbMinCycleTime = New System.Windows.Forms.TextBox()
        Me.tbBitrate = New System.Windows.Forms.TextBox()
        Me.lblBitrate = New System.Windows.Forms.Label()
        Me.tbIOLRevision = New System.Windows.Forms.TextBox()
        Me.tbVendorID = New System.Windows.Forms.TextBox()
        Me.lblVendorID = New System.Windows.Forms.Label()
        Me.tbDeviceID = New System.Windows.Forms.TextBox()
        Me.lblDeviceID = New System.Windows.Forms.Label()
        Me.tbVendor = New System.Windows.Forms.TextBox()
        Me.lblVendor = New System.Windows.Forms.Label()
        Me.tbDevice = New System.Windows.Forms.TextBox()
        Me.PBIOLINK = New System.Windows.Forms.PictureBox()
        Me.lblDevice = New System.Windows.Forms.Label()
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.GBCommands.SuspendLayout()
        Me.GBIODD.SuspendLayout()
        Me.GBConnection.SuspendLayout()
        CType(Me.DGVConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GBOverview.SuspendLayout()
        CType(Me.PBDevice, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBVendor, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBIOLINK, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GBCommands
        '
        Me.GBCommands.Controls.Add(Me.cmdOperate)
        Me.GBCommands.Controls.Add(Me.cmdDSStore)
        Me.GBCommands.Location = New System.Drawing.Point(613, 307)
        Me.GBCommands.Name = "GBCommands"
        Me.GBCommands.Size = New System.Drawing.Size(314, 75)
        Me.GBCommands.TabIndex = 7
        Me.GBCommands.TabStop = False
        Me.GBCommands.Text = "Commands"
        '
        'cmdOperate
        '
        Me.cmdOperate.Location = New System.Drawing.Point(36, 25)
        Me.cmdOperate.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdOperate.Name = "cmdOperate"
        Me.cmdOperate.Size = New System.Drawing.Size(85, 24)
        Me.cmdOperate.TabIndex = 70
        Me.cmdOperate.Text = "Operate"
        Me.TT.SetToolTip(Me.cmdOperate, "Changes to operate mode")
        Me.cmdOperate.UseVisualStyleBackColor = True
        Me.cmdOperate.Visible = False
        '
        'cmdDSStore
        '
        Me.cmdDSStore.Location = New System.Drawing.Point(159, 25)
        Me.cmdDSStore.Margin = New System.Windows.Forms.Padding(2)
        Me.cmdDSStore.Name = "cmdDSStore"
        Me.cmdDSStore.Size = New System.Drawing.Size(85, 24)
        Me.cmdDSStore.TabIndex = 69
        Me.cmdDSStore.Text = "DS store"
        Me.TT.SetToolTip(Me.cmdDSStore, "Activates DS Upload Request for next IO-Link Master Connection.")
        Me.cmdDSStore.UseVisualStyleBackColor = True
        Me.cmdDSStore.Visible = False
        '
        'GBIODD
        '
        Me.GBIODD.Controls.Add(Me.lblIODD)
        Me.GBIODD.Controls.Add(Me.tbIODD)
        Me.GBIODD.Controls.Add(Me.lblIODDRevision)
        Me.GBIODD.Controls.Add(Me.tbIODDRevision)
        Me.GBIODD.Controls.Add(Me.lblIODDDate)
        Me.GBIODD.Controls.Add(Me.tbIODDDate)
        Me.GBIODD.Location = New System.Drawing.Point(3, 307)
        Me.GBIODD.Name = "GBIODD"
        Me.GBIODD.Size = New System.Drawing.Size(592, 75)
        Me.GBIODD.TabIndex = 6
        Me.GBIODD.TabStop = False
        Me.GBIODD.Text = "IO Device Description"
        '
        'lblIODD
        '
        Me.lblIODD.AutoSize = True
        Me.lblIODD.Location = New System.Drawing.Point(5, 25)
        Me.lblIODD.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblIODD.Name = "lblIODD"
        Me.lblIODD.Size = New System.Drawing.Size(34, 13)
        Me.lblIODD.TabIndex = 58
        Me.lblIODD.Text = "IODD"
        '
        'tbIODD
        '
        Me.tbIODD.Location = New System.Drawing.Point(93, 22)
        Me.tbIODD.Margin = New System.Windows.Forms.Padding(2)
        Me.tbIODD.Name = "tbIODD"
        Me.tbIODD.ReadOnly = True
        Me.tbIODD.Size = New System.Drawing.Size(494, 20)
        Me.tbIODD.TabIndex = 59
        '
        'lblIODDRevision
        '
        Me.lblIODDRevision.AutoSize = True
        Me.lblIODDRevision.Location = New System.Drawing.Point(145, 49)
        Me.lblIODDRevision.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblIODDRevision.Name = "lblIODDRevision"
        Me.lblIODDRevision.Size = New System.Drawing.Size(48, 13)
        Me.lblIODDRevision.TabIndex = 62
        Me.lblIODDRevision.Text = "Revision"
        '
        'tbIODDRevision
        '
        Me.tbIODDRevision.Location = New System.Drawing.Point(251, 46)
        Me.tbIODDRevision.Margin = New System.Windows.Forms.Padding(2)
        Me.tbIODDRevision.Name = "tbIODDRevision"
        Me.tbIODDRevision.ReadOnly = True
        Me.tbIODDRevision.Size = New System.Drawing.Size(84, 20)
        Me.tbIODDRevision.TabIndex = 65
        Me.tbIODDRevision.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIODDDate
        '
        Me.lblIODDDate.AutoSize = True
        Me.lblIODDDate.Location = New System.Drawing.Point(375, 49)
        Me.lblIODDDate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblIODDDate.Name = "lblIODDDate"
        Me.lblIODDDate.Size = New System.Drawing.Size(30, 13)
        Me.lblIODDDate.TabIndex = 63
        Me.lblIODDDate.Text = "Date"
        '
        'tbIODDDate
        '
        Me.tbIODDDate.Location = New System.Drawing.Point(465, 46)
        Me.tbIODDDate.Margin = New System.Windows.Forms.Padding(2)
        Me.tbIODDDate.Name = "tbIODDDate"
        Me.tbIODDDate.ReadOnly = True
        Me.tbIODDDate.Size = New System.Drawing.Size(122, 20)
        Me.tbIODDDate.TabIndex = 66
        Me.tbIODDDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GBConnection
        '
        Me.GBConnection.Controls.Add(Me.DGVConnection)
        Me.GBConnection.Controls.Add(Me.tbConnectionDescription)
        Me.GBConnection.Controls.Add(Me.lblConnectionDescription)
        Me.GBConnection.Controls.Add(Me.PBConnection)
        Me.GBConnection.Location = New System.Drawing.Point(3, 387)
        Me.GBConnection.Name = "GBConnection"
        Me.GBConnection.Size = New System.Drawing.Size(924, 190)
        Me.GBConnection.TabIndex = 5
        Me.GBConnection.TabStop = False
        Me.GBConnection.Text = "Connection"
        '
        'DGVConnection
        '
        Me.DGVConnection.AllowUserToAddRows = False
        Me.DGVConnection.AllowUserToDeleteRows = False
        Me.DGVConnection.AllowUserToResizeColumns = False
        Me.DGVConnection.AllowUserToResizeRows = False
        Me.DGVConnection.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGVConnection.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGVConnection.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Nb, Me.wireName, Me.func, Me.color})
        Me.DGVConnection.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGVConnection.Location = New System.Drawing.Point(8, 73)
        Me.DGVConnection.Name = "DGVConnection"
        Me.DGVConnection.ReadOnly = True
        Me.DGVConnection.RowHeadersVisible = False
        Me.DGVConnection.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGVConnection.ShowCellErrors = False
        Me.DGVConnection.ShowCellToolTips = False
        Me.DGVConnection.ShowEditingIcon = False
        Me.DGVConnection.ShowRowErrors = False
        Me.DGVConnection.Size = New System.Drawing.Size(741, 105)
        Me.DGVConnection.TabIndex = 90
        '
        'Nb
        '
        Me.Nb.Frozen = True
        Me.Nb.HeaderText = "nb"
        Me.Nb.Name = "Nb"
        Me.Nb.ReadOnly = True
        Me.Nb.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.Nb.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Nb.Width = 40
        '
        'wireName
        '
        Me.wireName.Frozen = True
        Me.wireName.HeaderText = "name"
        Me.wireName.Name = "wireName"
        Me.wireName.ReadOnly = True
        Me.wireName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.wireName.Width = 140
        '
        'func
        '
        Me.func.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.func.Frozen = True
        Me.func.HeaderText = "function"
        Me.func.Name = "func"
        Me.func.ReadOnly = True
        Me.func.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.func.Width = 240
        '
        'color
        '
        Me.color.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.color.HeaderText = "color"
        Me.color.Name = "color"
        Me.color.ReadOnly = True
        Me.color.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tbConnectionDescription
        '
        Me.tbConnectionDescription.AllowDrop = True
        Me.tbConnectionDescription.Location = New System.Drawing.Point(93, 18)
        Me.tbConnectionDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.tbConnectionDescription.Multiline = True
        Me.tbConnectionDescription.Name = "tbConnectionDescription"
        Me.tbConnectionDescription.ReadOnly = True
        Me.tbConnectionDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbConnectionDescription.Size = New System.Drawing.Size(656, 50)
        Me.tbConnectionDescription.TabIndex = 89
        Me.tbConnectionDescription.TabStop = False
        '
        'lblConnectionDescription
        '
        Me.lblConnectionDescription.AutoSize = True
        Me.lblConnectionDescription.Location = New System.Drawing.Point(5, 32)
        Me.lblConnectionDescription.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblConnectionDescription.Name = "lblConnectionDescription"
        Me.lblConnectionDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblConnectionDescription.TabIndex = 88
        Me.lblConnectionDescription.Text = "Description"
        '
        'PBConnection
        '
        Me.PBConnection.Location = New System.Drawing.Point(753, 18)
        Me.PBConnection.Margin = New System.Windows.Forms.Padding(2)
        Me.PBConnection.Name = "PBConnection"
        Me.PBConnection.Size = New System.Drawing.Size(160, 160)
        Me.PBConnection.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBConnection.TabIndex = 87
        Me.PBConnection.TabStop = False
        '
        'GBOverview
        '
        Me.GBOverview.Controls.Add(Me.lblMinCycleTime)
        Me.GBOverview.Controls.Add(Me.PBDevice)
        Me.GBOverview.Controls.Add(Me.PBVendor)
        Me.GBOverview.Controls.Add(Me.lblIOLRevision)
        Me.GBOverview.Controls.Add(Me.tbVendorURL)
        Me.GBOverview.Controls.Add(Me.lblVendorURL)
        Me.GBOverview.Controls.Add(Me.lblVendorText)
        Me.GBOverview.Controls.Add(Me.tbVendorText)
        Me.GBOverview.Controls.Add(Me.tbDescription)
        Me.GBOverview.Controls.Add(Me.lblDescription)
        Me.GBOverview.Controls.Add(Me.tbSIOmode)
        Me.GBOverview.Controls.Add(Me.lblSIOmode)
        Me.GBOverview.Controls.Add(Me.tbMinCycleTime)
        Me.GBOverview.Controls.Add(Me.tbBitrate)
        Me.GBOverview.Controls.Add(Me.lblBitrate)
        Me.GBOverview.Controls.Add(Me.tbIOLRevision)
        Me.GBOverview.Controls.Add(Me.tbVendorID)
        Me.GBOverview.Controls.Add(Me.lblVendorID)
        Me.GBOverview.Controls.Add(Me.tbDeviceID)
        Me.GBOverview.Controls.Add(Me.lblDeviceID)
        Me.GBOverview.Controls.Add(Me.tbVendor)
        Me.GBOverview.Controls.Add(Me.lblVendor)
        Me.GBOverview.Controls.Add(Me.tbDevice)
        Me.GBOverview.Controls.Add(Me.PBIOLINK)
        Me.GBOverview.Controls.Add(Me.lblDevice)
        Me.GBOverview.Location = New System.Drawing.Point(3, 3)
        Me.GBOverview.Name = "GBOverview"
        Me.GBOverview.Size = New System.Drawing.Size(924, 297)
        Me.GBOverview.TabIndex = 4
        Me.GBOverview.TabStop = False
        Me.GBOverview.Text = "Overview"
        '
        'lblMinCycleTime
        '
        Me.lblMinCycleTime.AutoSize = True
        Me.lblMinCycleTime.Location = New System.Drawing.Point(248, 268)
        Me.lblMinCycleTime.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblMinCycleTime.Name = "lblMinCycleTime"
        Me.lblMinCycleTime.Size = New System.Drawing.Size(73, 13)
        Me.lblMinCycleTime.TabIndex = 84
        Me.lblMinCycleTime.Text = "MinCycleTime"
        '
        'PBDevice
        '
        Me.PBDevice.Location = New System.Drawing.Point(753, 125)
        Me.PBDevice.Margin = New System.Windows.Forms.Padding(2)
        Me.PBDevice.Name = "PBDevice"
        Me.PBDevice.Size = New System.Drawing.Size(160, 160)
        Me.PBDevice.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBDevice.TabIndex = 52
        Me.PBDevice.TabStop = False
        '
        'PBVendor
        '
        Me.PBVendor.Location = New System.Drawing.Point(753, 26)
        Me.PBVendor.Margin = New System.Windows.Forms.Padding(2)
        Me.PBVendor.Name = "PBVendor"
        Me.PBVendor.Size = New System.Drawing.Size(160, 90)
        Me.PBVendor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBVendor.TabIndex = 53
        Me.PBVendor.TabStop = False
        '
        'lblIOLRevision
        '
        Me.lblIOLRevision.AutoSize = True
        Me.lblIOLRevision.Location = New System.Drawing.Point(248, 248)
        Me.lblIOLRevision.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblIOLRevision.Name = "lblIOLRevision"
        Me.lblIOLRevision.Size = New System.Drawing.Size(85, 13)
        Me.lblIOLRevision.TabIndex = 82
        Me.lblIOLRevision.Text = "IO-Link Revision"
        '
        'tbVendorURL
        '
        Me.tbVendorURL.Location = New System.Drawing.Point(531, 74)
        Me.tbVendorURL.Margin = New System.Windows.Forms.Padding(2)
        Me.tbVendorURL.Name = "tbVendorURL"
        Me.tbVendorURL.ReadOnly = True
        Me.tbVendorURL.Size = New System.Drawing.Size(218, 20)
        Me.tbVendorURL.TabIndex = 81
        '
        'lblVendorURL
        '
        Me.lblVendorURL.AutoSize = True
        Me.lblVendorURL.Location = New System.Drawing.Point(482, 77)
        Me.lblVendorURL.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVendorURL.Name = "lblVendorURL"
        Me.lblVendorURL.Size = New System.Drawing.Size(29, 13)
        Me.lblVendorURL.TabIndex = 80
        Me.lblVendorURL.Text = "URL"
        '
        'lblVendorText
        '
        Me.lblVendorText.AutoSize = True
        Me.lblVendorText.Location = New System.Drawing.Point(248, 53)
        Me.lblVendorText.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVendorText.Name = "lblVendorText"
        Me.lblVendorText.Size = New System.Drawing.Size(65, 13)
        Me.lblVendorText.TabIndex = 79
        Me.lblVendorText.Text = "Vendor Text"
        '
        'tbVendorText
        '
        Me.tbVendorText.Location = New System.Drawing.Point(378, 50)
        Me.tbVendorText.Margin = New System.Windows.Forms.Padding(2)
        Me.tbVendorText.Name = "tbVendorText"
        Me.tbVendorText.ReadOnly = True
        Me.tbVendorText.Size = New System.Drawing.Size(371, 20)
        Me.tbVendorText.TabIndex = 78
        '
        'tbDescription
        '
        Me.tbDescription.AllowDrop = True
        Me.tbDescription.Location = New System.Drawing.Point(148, 149)
        Me.tbDescription.Margin = New System.Windows.Forms.Padding(2)
        Me.tbDescription.Multiline = True
        Me.tbDescription.Name = "tbDescription"
        Me.tbDescription.ReadOnly = True
        Me.tbDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbDescription.Size = New System.Drawing.Size(601, 88)
        Me.tbDescription.TabIndex = 77
        Me.tbDescription.TabStop = False
        '
        'lblDescription
        '
        Me.lblDescription.AutoSize = True
        Me.lblDescription.Location = New System.Drawing.Point(5, 154)
        Me.lblDescription.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDescription.Name = "lblDescription"
        Me.lblDescription.Size = New System.Drawing.Size(60, 13)
        Me.lblDescription.TabIndex = 76
        Me.lblDescription.Text = "Description"
        '
        'tbSIOmode
        '
        Me.tbSIOmode.Location = New System.Drawing.Point(571, 241)
        Me.tbSIOmode.Margin = New System.Windows.Forms.Padding(2)
        Me.tbSIOmode.Name = "tbSIOmode"
        Me.tbSIOmode.ReadOnly = True
        Me.tbSIOmode.Size = New System.Drawing.Size(80, 20)
        Me.tbSIOmode.TabIndex = 75
        '
        'lblSIOmode
        '
        Me.lblSIOmode.AutoSize = True
        Me.lblSIOmode.Location = New System.Drawing.Point(482, 244)
        Me.lblSIOmode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblSIOmode.Name = "lblSIOmode"
        Me.lblSIOmode.Size = New System.Drawing.Size(54, 13)
        Me.lblSIOmode.TabIndex = 74
        Me.lblSIOmode.Text = "SIO mode"
        '
        'tbMinCycleTime
        '
        Me.tbMinCycleTime.Location = New System.Drawing.Point(378, 265)
        Me.tbMinCycleTime.Margin = New System.Windows.Forms.Padding(2)
        Me.tbMinCycleTime.Name = "tbMinCycleTime"
        Me.tbMinCycleTime.ReadOnly = True
        Me.tbMinCycleTime.Size = New System.Drawing.Size(80, 20)
        Me.tbMinCycleTime.TabIndex = 73
        '
        'tbBitrate
        '
        Me.tbBitrate.Location = New System.Drawing.Point(148, 265)
        Me.tbBitrate.Margin = New System.Windows.Forms.Padding(2)
        Me.tbBitrate.Name = "tbBitrate"
        Me.tbBitrate.ReadOnly = True
        Me.tbBitrate.Size = New System.Drawing.Size(87, 20)
        Me.tbBitrate.TabIndex = 72
        '
        'lblBitrate
        '
        Me.lblBitrate.AutoSize = True
        Me.lblBitrate.Location = New System.Drawing.Point(5, 268)
        Me.lblBitrate.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblBitrate.Name = "lblBitrate"
        Me.lblBitrate.Size = New System.Drawing.Size(37, 13)
        Me.lblBitrate.TabIndex = 71
        Me.lblBitrate.Text = "Bitrate"
        '
        'tbIOLRevision
        '
        Me.tbIOLRevision.Location = New System.Drawing.Point(378, 241)
        Me.tbIOLRevision.Margin = New System.Windows.Forms.Padding(2)
        Me.tbIOLRevision.Name = "tbIOLRevision"
        Me.tbIOLRevision.ReadOnly = True
        Me.tbIOLRevision.Size = New System.Drawing.Size(80, 20)
        Me.tbIOLRevision.TabIndex = 68
        '
        'tbVendorID
        '
        Me.tbVendorID.Location = New System.Drawing.Point(378, 74)
        Me.tbVendorID.Margin = New System.Windows.Forms.Padding(2)
        Me.tbVendorID.Name = "tbVendorID"
        Me.tbVendorID.ReadOnly = True
        Me.tbVendorID.Size = New System.Drawing.Size(80, 20)
        Me.tbVendorID.TabIndex = 61
        '
        'lblVendorID
        '
        Me.lblVendorID.AutoSize = True
        Me.lblVendorID.Location = New System.Drawing.Point(248, 77)
        Me.lblVendorID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVendorID.Name = "lblVendorID"
        Me.lblVendorID.Size = New System.Drawing.Size(55, 13)
        Me.lblVendorID.TabIndex = 60
        Me.lblVendorID.Text = "Vendor ID"
        '
        'tbDeviceID
        '
        Me.tbDeviceID.Location = New System.Drawing.Point(148, 241)
        Me.tbDeviceID.Margin = New System.Windows.Forms.Padding(2)
        Me.tbDeviceID.Name = "tbDeviceID"
        Me.tbDeviceID.ReadOnly = True
        Me.tbDeviceID.Size = New System.Drawing.Size(87, 20)
        Me.tbDeviceID.TabIndex = 57
        '
        'lblDeviceID
        '
        Me.lblDeviceID.AutoSize = True
        Me.lblDeviceID.Location = New System.Drawing.Point(5, 248)
        Me.lblDeviceID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDeviceID.Name = "lblDeviceID"
        Me.lblDeviceID.Size = New System.Drawing.Size(55, 13)
        Me.lblDeviceID.TabIndex = 56
        Me.lblDeviceID.Text = "Device ID"
        '
        'tbVendor
        '
        Me.tbVendor.Location = New System.Drawing.Point(378, 26)
        Me.tbVendor.Margin = New System.Windows.Forms.Padding(2)
        Me.tbVendor.Name = "tbVendor"
        Me.tbVendor.ReadOnly = True
        Me.tbVendor.Size = New System.Drawing.Size(371, 20)
        Me.tbVendor.TabIndex = 55
        '
        'lblVendor
        '
        Me.lblVendor.AutoSize = True
        Me.lblVendor.Location = New System.Drawing.Point(248, 29)
        Me.lblVendor.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblVendor.Name = "lblVendor"
        Me.lblVendor.Size = New System.Drawing.Size(41, 13)
        Me.lblVendor.TabIndex = 54
        Me.lblVendor.Text = "Vendor"
        '
        'tbDevice
        '
        Me.tbDevice.Location = New System.Drawing.Point(148, 125)
        Me.tbDevice.Margin = New System.Windows.Forms.Padding(2)
        Me.tbDevice.Name = "tbDevice"
        Me.tbDevice.ReadOnly = True
        Me.tbDevice.Size = New System.Drawing.Size(601, 20)
        Me.tbDevice.TabIndex = 51
        '
        'PBIOLINK
        '
        Me.PBIOLINK.Location = New System.Drawing.Point(5, 26)
        Me.PBIOLINK.Margin = New System.Windows.Forms.Padding(2)
        Me.PBIOLINK.Name = "PBIOLINK"
        Me.PBIOLINK.Size = New System.Drawing.Size(180, 60)
        Me.PBIOLINK.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBIOLINK.TabIndex = 50
        Me.PBIOLINK.TabStop = False
        '
        'lblDevice
        '
        Me.lblDevice.AutoSize = True
        Me.lblDevice.Location = New System.Drawing.Point(5, 132)
        Me.lblDevice.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblDevice.Name = "lblDevice"
        Me.lblDevice.Size = New System.Drawing.Size(41, 13)
        Me.lblDevice.TabIndex = 49
        Me.lblDevice.Text = "Device"
        '
        'ucCommon
        '
        Me.Controls.Add(Me.GBCommands)
        Me.Controls.Add(Me.GBConnection)
        Me.Controls.Add(Me.GBOverview)
        Me.Controls.Add(Me.GBIODD)
        Me.Name = "ucCommon"
        Me.Size = New System.Drawing.Size(930, 584)
        Me.GBCommands.ResumeLayout(False)
        Me.GBIODD.ResumeLayout(False)
        Me.GBIODD.PerformLayout()
        Me.GBConnection.ResumeLayout(False)
        Me.GBConnection.PerformLayout()
        CType(Me.DGVConnection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBConnection, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GBOverview.ResumeLayout(False)
        Me.GBOverview.PerformLayout()
        CType(Me.PBDevice, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBVendor, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBIOLINK, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents GBCommands As System.Windows.Forms.GroupBox
    Friend WithEvents cmdDSStore As System.Windows.Forms.Button
    Friend WithEvents GBIODD As System.Windows.Forms.GroupBox
    Friend WithEvents lblIODD As System.Windows.Forms.Label
    Friend WithEvents tbIODD As System.Windows.Forms.TextBox
    Friend WithEvents lblIODDRevision As System.Windows.Forms.Label
    Friend WithEvents tbIODDRevision As System.Windows.Forms.TextBox
    Friend WithEvents lblIODDDate As System.Windows.Forms.Label
    Friend WithEvents tbIODDDate As System.Windows.Forms.TextBox
    Friend WithEvents GBConnection As System.Windows.Forms.GroupBox
    Friend WithEvents PBConnection As System.Windows.Forms.PictureBox
    Friend WithEvents GBOverview As System.Windows.Forms.GroupBox
    Friend WithEvents lblMinCycleTime As System.Windows.Forms.Label
    Friend WithEvents lblIOLRevision As System.Windows.Forms.Label
    Friend WithEvents tbVendorURL As System.Windows.Forms.TextBox
    Friend WithEvents lblVendorURL As System.Windows.Forms.Label
    Friend WithEvents lblVendorText As System.Windows.Forms.Label
    Friend WithEvents tbVendorText As System.Windows.Forms.TextBox
    Friend WithEvents tbDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents tbSIOmode As System.Windows.Forms.TextBox
    Friend WithEvents lblSIOmode As System.Windows.Forms.Label
    Friend WithEvents tbMinCycleTime As System.Windows.Forms.TextBox
    Friend WithEvents tbBitrate As System.Windows.Forms.TextBox
    Friend WithEvents lblBitrate As System.Windows.Forms.Label
    Friend WithEvents tbIOLRevision As System.Windows.Forms.TextBox
    Friend WithEvents tbVendorID As System.Windows.Forms.TextBox
    Friend WithEvents lblVendorID As System.Windows.Forms.Label
    Friend WithEvents tbDeviceID As System.Windows.Forms.TextBox
    Friend WithEvents lblDeviceID As System.Windows.Forms.Label
    Friend WithEvents tbVendor As System.Windows.Forms.TextBox
    Friend WithEvents lblVendor As System.Windows.Forms.Label
    Friend WithEvents PBVendor As System.Windows.Forms.PictureBox
    Friend WithEvents PBDevice As System.Windows.Forms.PictureBox
    Friend WithEvents tbDevice As System.Windows.Forms.TextBox
    Friend WithEvents PBIOLINK As System.Windows.Forms.PictureBox
    Friend WithEvents lblDevice As System.Windows.Forms.Label
    Friend WithEvents cmdOperate As System.Windows.Forms.Button
    Friend WithEvents tbConnectionDescription As System.Windows.Forms.TextBox
    Friend WithEvents lblConnectionDescription As System.Windows.Forms.Label
    Friend WithEvents DGVConnection As System.Windows.Forms.DataGridView
    Friend WithEvents name1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nb As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents wireName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents func As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents color As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TT As System.Windows.Forms.ToolTip
End Class
