Partial Class ucMaster
    Inherits System.Windows.Forms.UserControl

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.tb_IOLM_VendorName = New System.Windows.Forms.TextBox
        Me.GB_Vendor = New System.Windows.Forms.GroupBox
        Me.Pb_Vendor = New System.Windows.Forms.PictureBox
        Me.GB_Master = New System.Windows.Forms.GroupBox
        Me.PanelPLC = New System.Windows.Forms.Panel
        Me.cmd_Online = New System.Windows.Forms.Button
        Me.tb_IOLM_MAC = New System.Windows.Forms.TextBox
        Me.cmd_Blink = New System.Windows.Forms.Button
        Me.cmd_Search = New System.Windows.Forms.Button
        Me.tb_IOLM_IOL_Revision = New System.Windows.Forms.TextBox
        Me.lbl_IOLM_IOL_Revision = New System.Windows.Forms.Label
        Me.tb_IOLM_IP = New System.Windows.Forms.TextBox
        Me.lbl_IOLM_Revision = New System.Windows.Forms.Label
        Me.Pb_BusType = New System.Windows.Forms.PictureBox
        Me.tb_IOLM_NameOfStation = New System.Windows.Forms.TextBox
        Me.tb_IOLM_Revision = New System.Windows.Forms.TextBox
        Me.lbl_IOLM_Name = New System.Windows.Forms.Label
        Me.tb_IOLM_Name = New System.Windows.Forms.TextBox
        Me.Pb_Master = New System.Windows.Forms.PictureBox
        Me.lbl_IOLM_NameOfStation = New System.Windows.Forms.Label
        Me.lbl_IOLM_IP = New System.Windows.Forms.Label
        Me.lbl_IOLM_MAC = New System.Windows.Forms.Label
        Me.GB_Ports = New System.Windows.Forms.GroupBox
        Me.cmd_DS_Download_PC = New System.Windows.Forms.Button
        Me.cmd_DS_Upload_PC = New System.Windows.Forms.Button
        Me.lbl_DS_PC_Transfer = New System.Windows.Forms.Label
        Me.cmd_CheckConfig = New System.Windows.Forms.Button
        Me.DGV_Ports = New System.Windows.Forms.DataGridView
        Me.p_Module = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.p_Port = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.p_Pin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.p_PortType = New System.Windows.Forms.DataGridViewImageColumn
        Me.p_Mode = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CMS_DGV_Ports_Mode = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.p_ModeDetails = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.p_Vendor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CMS_DGV_Ports_Device = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS_DGV_Ports_Device_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS_DGV_Ports_Device_ImportIODD = New System.Windows.Forms.ToolStripMenuItem
        Me.p_Device = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.p_Out = New System.Windows.Forms.DataGridViewImageColumn
        Me.p_Inp = New System.Windows.Forms.DataGridViewImageColumn
        Me.GB_PortConfig = New System.Windows.Forms.GroupBox
        Me.GB_Identification = New System.Windows.Forms.GroupBox
        Me.tb_SA = New System.Windows.Forms.TextBox
        Me.lbl_SA = New System.Windows.Forms.Label
        Me.lbl_0x = New System.Windows.Forms.Label
        Me.chk_Adapter = New System.Windows.Forms.CheckBox
        Me.tb_UniqueId = New System.Windows.Forms.TextBox
        Me.lbl_UniqueId = New System.Windows.Forms.Label
        Me.tb_ProductID = New System.Windows.Forms.TextBox
        Me.lbl_IODD = New System.Windows.Forms.Label
        Me.tb_VendorID = New System.Windows.Forms.TextBox
        Me.tb_InspectionLevel = New System.Windows.Forms.TextBox
        Me.tb_DeviceID = New System.Windows.Forms.TextBox
        Me.tb_Serialnumber = New System.Windows.Forms.TextBox
        Me.tb_IODD = New System.Windows.Forms.TextBox
        Me.tb_IOLRevision = New System.Windows.Forms.TextBox
        Me.cb_InspectionLevel = New System.Windows.Forms.ComboBox
        Me.lbl_VendorID = New System.Windows.Forms.Label
        Me.lbl_DeviceID = New System.Windows.Forms.Label
        Me.lbl_ProductID = New System.Windows.Forms.Label
        Me.lbl_Serialnumber = New System.Windows.Forms.Label
        Me.lbl_IOLRevision = New System.Windows.Forms.Label
        Me.lbl_InspectionLevel = New System.Windows.Forms.Label
        Me.GB_DS = New System.Windows.Forms.GroupBox
        Me.tb_DS_Mode = New System.Windows.Forms.TextBox
        Me.cmd_DS_Clear = New System.Windows.Forms.Button
        Me.cmd_DS_Download = New System.Windows.Forms.Button
        Me.cmd_DS_Upload = New System.Windows.Forms.Button
        Me.cb_DS_Mode = New System.Windows.Forms.ComboBox
        Me.tb_DS_State = New System.Windows.Forms.TextBox
        Me.lbl_DS_Mode = New System.Windows.Forms.Label
        Me.lbl_DS_State = New System.Windows.Forms.Label
        Me.GB_ProcessData = New System.Windows.Forms.GroupBox
        Me.tb_CPDL_I = New System.Windows.Forms.TextBox
        Me.tb_DPDL_I = New System.Windows.Forms.TextBox
        Me.tb_DPDL_O = New System.Windows.Forms.TextBox
        Me.tb_CPDL_O = New System.Windows.Forms.TextBox
        Me.lbl_Input = New System.Windows.Forms.Label
        Me.lbl_Output = New System.Windows.Forms.Label
        Me.lbl_InputDev = New System.Windows.Forms.Label
        Me.lbl_OutputDev = New System.Windows.Forms.Label
        Me.TT = New System.Windows.Forms.ToolTip(Me.components)
        Me.TimerSIO = New System.Windows.Forms.Timer(Me.components)
        Me.GB_Vendor.SuspendLayout()
        CType(Me.Pb_Vendor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_Master.SuspendLayout()
        CType(Me.Pb_BusType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Pb_Master, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GB_Ports.SuspendLayout()
        CType(Me.DGV_Ports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_DGV_Ports_Device.SuspendLayout()
        Me.GB_PortConfig.SuspendLayout()
        Me.GB_Identification.SuspendLayout()
        Me.GB_DS.SuspendLayout()
        Me.GB_ProcessData.SuspendLayout()
        Me.SuspendLayout()
        '
        'tb_IOLM_VendorName
        '
        Me.tb_IOLM_VendorName.Location = New System.Drawing.Point(5, 112)
        Me.tb_IOLM_VendorName.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_VendorName.Name = "tb_IOLM_VendorName"
        Me.tb_IOLM_VendorName.ReadOnly = True
        Me.tb_IOLM_VendorName.Size = New System.Drawing.Size(160, 20)
        Me.tb_IOLM_VendorName.TabIndex = 0
        Me.tb_IOLM_VendorName.TabStop = False
        Me.tb_IOLM_VendorName.Text = "ELNERO TE"
        '
        'GB_Vendor
        '
        Me.GB_Vendor.Controls.Add(Me.Pb_Vendor)
        Me.GB_Vendor.Controls.Add(Me.tb_IOLM_VendorName)
        Me.GB_Vendor.Location = New System.Drawing.Point(3, 2)
        Me.GB_Vendor.Name = "GB_Vendor"
        Me.GB_Vendor.Size = New System.Drawing.Size(177, 144)
        Me.GB_Vendor.TabIndex = 0
        Me.GB_Vendor.TabStop = False
        Me.GB_Vendor.Text = "Vendor"
        '
        'Pb_Vendor
        '
        Me.Pb_Vendor.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pb_Vendor.Location = New System.Drawing.Point(5, 18)
        Me.Pb_Vendor.Margin = New System.Windows.Forms.Padding(2)
        Me.Pb_Vendor.Name = "Pb_Vendor"
        Me.Pb_Vendor.Size = New System.Drawing.Size(160, 90)
        Me.Pb_Vendor.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pb_Vendor.TabIndex = 21
        Me.Pb_Vendor.TabStop = False
        '
        'GB_Master
        '
        Me.GB_Master.Controls.Add(Me.PanelPLC)
        Me.GB_Master.Controls.Add(Me.cmd_Online)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_MAC)
        Me.GB_Master.Controls.Add(Me.cmd_Blink)
        Me.GB_Master.Controls.Add(Me.cmd_Search)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_IOL_Revision)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_IOL_Revision)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_IP)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_Revision)
        Me.GB_Master.Controls.Add(Me.Pb_BusType)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_NameOfStation)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_Revision)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_Name)
        Me.GB_Master.Controls.Add(Me.tb_IOLM_Name)
        Me.GB_Master.Controls.Add(Me.Pb_Master)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_NameOfStation)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_IP)
        Me.GB_Master.Controls.Add(Me.lbl_IOLM_MAC)
        Me.GB_Master.Location = New System.Drawing.Point(186, 2)
        Me.GB_Master.Name = "GB_Master"
        Me.GB_Master.Size = New System.Drawing.Size(755, 144)
        Me.GB_Master.TabIndex = 0
        Me.GB_Master.TabStop = False
        Me.GB_Master.Text = "IO-Link Master"
        '
        'PanelPLC
        '
        Me.PanelPLC.BackColor = System.Drawing.Color.LightGray
        Me.PanelPLC.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelPLC.Location = New System.Drawing.Point(368, 27)
        Me.PanelPLC.Name = "PanelPLC"
        Me.PanelPLC.Size = New System.Drawing.Size(10, 10)
        Me.PanelPLC.TabIndex = 37
        Me.TT.SetToolTip(Me.PanelPLC, "PLC Connect Indication")
        '
        'cmd_Online
        '
        Me.cmd_Online.BackColor = System.Drawing.Color.LightSalmon
        Me.cmd_Online.Location = New System.Drawing.Point(257, 13)
        Me.cmd_Online.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_Online.Name = "cmd_Online"
        Me.cmd_Online.Size = New System.Drawing.Size(104, 24)
        Me.cmd_Online.TabIndex = 0
        Me.cmd_Online.Text = "Go Online"
        Me.cmd_Online.UseVisualStyleBackColor = False
        '
        'tb_IOLM_MAC
        '
        Me.tb_IOLM_MAC.Location = New System.Drawing.Point(635, 112)
        Me.tb_IOLM_MAC.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_MAC.Name = "tb_IOLM_MAC"
        Me.tb_IOLM_MAC.ReadOnly = True
        Me.tb_IOLM_MAC.Size = New System.Drawing.Size(113, 20)
        Me.tb_IOLM_MAC.TabIndex = 36
        Me.tb_IOLM_MAC.TabStop = False
        '
        'cmd_Blink
        '
        Me.cmd_Blink.Location = New System.Drawing.Point(526, 13)
        Me.cmd_Blink.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_Blink.Name = "cmd_Blink"
        Me.cmd_Blink.Size = New System.Drawing.Size(104, 24)
        Me.cmd_Blink.TabIndex = 1
        Me.cmd_Blink.Text = "Blink"
        Me.cmd_Blink.UseVisualStyleBackColor = True
        '
        'cmd_Search
        '
        Me.cmd_Search.Location = New System.Drawing.Point(634, 13)
        Me.cmd_Search.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_Search.Name = "cmd_Search"
        Me.cmd_Search.Size = New System.Drawing.Size(113, 24)
        Me.cmd_Search.TabIndex = 2
        Me.cmd_Search.Text = "Search Master"
        Me.cmd_Search.UseVisualStyleBackColor = True
        '
        'tb_IOLM_IOL_Revision
        '
        Me.tb_IOLM_IOL_Revision.Location = New System.Drawing.Point(526, 65)
        Me.tb_IOLM_IOL_Revision.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_IOL_Revision.Name = "tb_IOLM_IOL_Revision"
        Me.tb_IOLM_IOL_Revision.ReadOnly = True
        Me.tb_IOLM_IOL_Revision.Size = New System.Drawing.Size(104, 20)
        Me.tb_IOLM_IOL_Revision.TabIndex = 0
        Me.tb_IOLM_IOL_Revision.TabStop = False
        '
        'lbl_IOLM_IOL_Revision
        '
        Me.lbl_IOLM_IOL_Revision.AutoSize = True
        Me.lbl_IOLM_IOL_Revision.Location = New System.Drawing.Point(365, 67)
        Me.lbl_IOLM_IOL_Revision.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_IOL_Revision.Name = "lbl_IOLM_IOL_Revision"
        Me.lbl_IOLM_IOL_Revision.Size = New System.Drawing.Size(85, 13)
        Me.lbl_IOLM_IOL_Revision.TabIndex = 32
        Me.lbl_IOLM_IOL_Revision.Text = "IO-Link Revision"
        '
        'tb_IOLM_IP
        '
        Me.tb_IOLM_IP.Location = New System.Drawing.Point(257, 112)
        Me.tb_IOLM_IP.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_IP.Name = "tb_IOLM_IP"
        Me.tb_IOLM_IP.ReadOnly = True
        Me.tb_IOLM_IP.Size = New System.Drawing.Size(104, 20)
        Me.tb_IOLM_IP.TabIndex = 0
        Me.tb_IOLM_IP.TabStop = False
        '
        'lbl_IOLM_Revision
        '
        Me.lbl_IOLM_Revision.AutoSize = True
        Me.lbl_IOLM_Revision.Location = New System.Drawing.Point(125, 67)
        Me.lbl_IOLM_Revision.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_Revision.Name = "lbl_IOLM_Revision"
        Me.lbl_IOLM_Revision.Size = New System.Drawing.Size(48, 13)
        Me.lbl_IOLM_Revision.TabIndex = 0
        Me.lbl_IOLM_Revision.Text = "Revision"
        '
        'Pb_BusType
        '
        Me.Pb_BusType.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pb_BusType.Location = New System.Drawing.Point(634, 40)
        Me.Pb_BusType.Margin = New System.Windows.Forms.Padding(2)
        Me.Pb_BusType.Name = "Pb_BusType"
        Me.Pb_BusType.Size = New System.Drawing.Size(114, 68)
        Me.Pb_BusType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pb_BusType.TabIndex = 23
        Me.Pb_BusType.TabStop = False
        '
        'tb_IOLM_NameOfStation
        '
        Me.tb_IOLM_NameOfStation.Location = New System.Drawing.Point(257, 89)
        Me.tb_IOLM_NameOfStation.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_NameOfStation.Name = "tb_IOLM_NameOfStation"
        Me.tb_IOLM_NameOfStation.ReadOnly = True
        Me.tb_IOLM_NameOfStation.Size = New System.Drawing.Size(373, 20)
        Me.tb_IOLM_NameOfStation.TabIndex = 0
        Me.tb_IOLM_NameOfStation.TabStop = False
        '
        'tb_IOLM_Revision
        '
        Me.tb_IOLM_Revision.Location = New System.Drawing.Point(257, 64)
        Me.tb_IOLM_Revision.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_Revision.Name = "tb_IOLM_Revision"
        Me.tb_IOLM_Revision.ReadOnly = True
        Me.tb_IOLM_Revision.Size = New System.Drawing.Size(104, 20)
        Me.tb_IOLM_Revision.TabIndex = 0
        Me.tb_IOLM_Revision.TabStop = False
        '
        'lbl_IOLM_Name
        '
        Me.lbl_IOLM_Name.AutoSize = True
        Me.lbl_IOLM_Name.Location = New System.Drawing.Point(125, 43)
        Me.lbl_IOLM_Name.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_Name.Name = "lbl_IOLM_Name"
        Me.lbl_IOLM_Name.Size = New System.Drawing.Size(35, 13)
        Me.lbl_IOLM_Name.TabIndex = 0
        Me.lbl_IOLM_Name.Text = "Name"
        '
        'tb_IOLM_Name
        '
        Me.tb_IOLM_Name.Location = New System.Drawing.Point(257, 41)
        Me.tb_IOLM_Name.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLM_Name.Name = "tb_IOLM_Name"
        Me.tb_IOLM_Name.ReadOnly = True
        Me.tb_IOLM_Name.Size = New System.Drawing.Size(373, 20)
        Me.tb_IOLM_Name.TabIndex = 0
        Me.tb_IOLM_Name.TabStop = False
        '
        'Pb_Master
        '
        Me.Pb_Master.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Pb_Master.Location = New System.Drawing.Point(5, 18)
        Me.Pb_Master.Margin = New System.Windows.Forms.Padding(2)
        Me.Pb_Master.Name = "Pb_Master"
        Me.Pb_Master.Size = New System.Drawing.Size(116, 116)
        Me.Pb_Master.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.Pb_Master.TabIndex = 22
        Me.Pb_Master.TabStop = False
        '
        'lbl_IOLM_NameOfStation
        '
        Me.lbl_IOLM_NameOfStation.AutoSize = True
        Me.lbl_IOLM_NameOfStation.Location = New System.Drawing.Point(125, 91)
        Me.lbl_IOLM_NameOfStation.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_NameOfStation.Name = "lbl_IOLM_NameOfStation"
        Me.lbl_IOLM_NameOfStation.Size = New System.Drawing.Size(83, 13)
        Me.lbl_IOLM_NameOfStation.TabIndex = 0
        Me.lbl_IOLM_NameOfStation.Text = "Name of Station"
        '
        'lbl_IOLM_IP
        '
        Me.lbl_IOLM_IP.AutoSize = True
        Me.lbl_IOLM_IP.Location = New System.Drawing.Point(125, 115)
        Me.lbl_IOLM_IP.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_IP.Name = "lbl_IOLM_IP"
        Me.lbl_IOLM_IP.Size = New System.Drawing.Size(67, 13)
        Me.lbl_IOLM_IP.TabIndex = 0
        Me.lbl_IOLM_IP.Text = "IP Address 1"
        '
        'lbl_IOLM_MAC
        '
        Me.lbl_IOLM_MAC.AutoSize = True
        Me.lbl_IOLM_MAC.Location = New System.Drawing.Point(523, 115)
        Me.lbl_IOLM_MAC.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLM_MAC.Name = "lbl_IOLM_MAC"
        Me.lbl_IOLM_MAC.Size = New System.Drawing.Size(80, 13)
        Me.lbl_IOLM_MAC.TabIndex = 35
        Me.lbl_IOLM_MAC.Text = "MAC Address 1"
        '
        'GB_Ports
        '
        Me.GB_Ports.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GB_Ports.Controls.Add(Me.cmd_DS_Download_PC)
        Me.GB_Ports.Controls.Add(Me.cmd_DS_Upload_PC)
        Me.GB_Ports.Controls.Add(Me.lbl_DS_PC_Transfer)
        Me.GB_Ports.Controls.Add(Me.cmd_CheckConfig)
        Me.GB_Ports.Controls.Add(Me.DGV_Ports)
        Me.GB_Ports.Location = New System.Drawing.Point(3, 152)
        Me.GB_Ports.Name = "GB_Ports"
        Me.GB_Ports.Size = New System.Drawing.Size(938, 271)
        Me.GB_Ports.TabIndex = 0
        Me.GB_Ports.TabStop = False
        Me.GB_Ports.Text = "Ports"
        '
        'cmd_DS_Download_PC
        '
        Me.cmd_DS_Download_PC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd_DS_Download_PC.Location = New System.Drawing.Point(311, 239)
        Me.cmd_DS_Download_PC.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_DS_Download_PC.Name = "cmd_DS_Download_PC"
        Me.cmd_DS_Download_PC.Size = New System.Drawing.Size(118, 24)
        Me.cmd_DS_Download_PC.TabIndex = 4
        Me.cmd_DS_Download_PC.Text = "Project to Master"
        Me.cmd_DS_Download_PC.UseVisualStyleBackColor = True
        '
        'cmd_DS_Upload_PC
        '
        Me.cmd_DS_Upload_PC.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmd_DS_Upload_PC.Location = New System.Drawing.Point(183, 239)
        Me.cmd_DS_Upload_PC.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_DS_Upload_PC.Name = "cmd_DS_Upload_PC"
        Me.cmd_DS_Upload_PC.Size = New System.Drawing.Size(113, 24)
        Me.cmd_DS_Upload_PC.TabIndex = 3
        Me.cmd_DS_Upload_PC.Text = "Master to Project"
        Me.cmd_DS_Upload_PC.UseVisualStyleBackColor = True
        '
        'lbl_DS_PC_Transfer
        '
        Me.lbl_DS_PC_Transfer.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lbl_DS_PC_Transfer.AutoSize = True
        Me.lbl_DS_PC_Transfer.Location = New System.Drawing.Point(11, 243)
        Me.lbl_DS_PC_Transfer.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_DS_PC_Transfer.Name = "lbl_DS_PC_Transfer"
        Me.lbl_DS_PC_Transfer.Size = New System.Drawing.Size(110, 13)
        Me.lbl_DS_PC_Transfer.TabIndex = 39
        Me.lbl_DS_PC_Transfer.Text = "Data Storage Backup"
        '
        'cmd_CheckConfig
        '
        Me.cmd_CheckConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmd_CheckConfig.Location = New System.Drawing.Point(818, 239)
        Me.cmd_CheckConfig.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_CheckConfig.Name = "cmd_CheckConfig"
        Me.cmd_CheckConfig.Size = New System.Drawing.Size(113, 24)
        Me.cmd_CheckConfig.TabIndex = 5
        Me.cmd_CheckConfig.Text = "Check Devices"
        Me.cmd_CheckConfig.UseVisualStyleBackColor = True
        '
        'DGV_Ports
        '
        Me.DGV_Ports.AllowDrop = True
        Me.DGV_Ports.AllowUserToAddRows = False
        Me.DGV_Ports.AllowUserToDeleteRows = False
        Me.DGV_Ports.AllowUserToResizeRows = False
        Me.DGV_Ports.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV_Ports.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV_Ports.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGV_Ports.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DGV_Ports.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.p_Module, Me.p_Port, Me.p_Pin, Me.p_PortType, Me.p_Mode, Me.p_ModeDetails, Me.p_Vendor, Me.p_Device, Me.p_Out, Me.p_Inp})
        Me.DGV_Ports.Location = New System.Drawing.Point(5, 19)
        Me.DGV_Ports.MultiSelect = False
        Me.DGV_Ports.Name = "DGV_Ports"
        Me.DGV_Ports.RowHeadersVisible = False
        Me.DGV_Ports.RowTemplate.Height = 24
        Me.DGV_Ports.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV_Ports.Size = New System.Drawing.Size(927, 211)
        Me.DGV_Ports.TabIndex = 0
        Me.DGV_Ports.TabStop = False
        '
        'p_Module
        '
        Me.p_Module.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.p_Module.DefaultCellStyle = DataGridViewCellStyle9
        Me.p_Module.Frozen = True
        Me.p_Module.HeaderText = "Module"
        Me.p_Module.MinimumWidth = 60
        Me.p_Module.Name = "p_Module"
        Me.p_Module.ReadOnly = True
        Me.p_Module.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Module.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Module.Visible = False
        Me.p_Module.Width = 60
        '
        'p_Port
        '
        Me.p_Port.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.p_Port.DefaultCellStyle = DataGridViewCellStyle40
        Me.p_Port.Frozen = True
        Me.p_Port.HeaderText = "Port"
        Me.p_Port.MinimumWidth = 10
        Me.p_Port.Name = "p_Port"
        Me.p_Port.ReadOnly = True
        Me.p_Port.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Port.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Port.Width = 40
        '
        'p_Pin
        '
        Me.p_Pin.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.p_Pin.DefaultCellStyle = DataGridViewCellStyle41
        Me.p_Pin.Frozen = True
        Me.p_Pin.HeaderText = "Pin"
        Me.p_Pin.MinimumWidth = 10
        Me.p_Pin.Name = "p_Pin"
        Me.p_Pin.ReadOnly = True
        Me.p_Pin.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Pin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Pin.Width = 36
        '
        'p_PortType
        '
        Me.p_PortType.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_PortType.Frozen = True
        Me.p_PortType.HeaderText = ""
        Me.p_PortType.Name = "p_PortType"
        Me.p_PortType.ReadOnly = True
        Me.p_PortType.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_PortType.Width = 20
        '
        'p_Mode
        '
        Me.p_Mode.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_Mode.ContextMenuStrip = Me.CMS_DGV_Ports_Mode
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.p_Mode.DefaultCellStyle = DataGridViewCellStyle42
        Me.p_Mode.Frozen = True
        Me.p_Mode.HeaderText = "Mode"
        Me.p_Mode.Name = "p_Mode"
        Me.p_Mode.ReadOnly = True
        Me.p_Mode.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Mode.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Mode.Width = 80
        '
        'CMS_DGV_Ports_Mode
        '
        Me.CMS_DGV_Ports_Mode.Name = "CMS_DGV_Ports_Mode"
        Me.CMS_DGV_Ports_Mode.Size = New System.Drawing.Size(61, 4)
        '
        'p_ModeDetails
        '
        Me.p_ModeDetails.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.p_ModeDetails.DefaultCellStyle = DataGridViewCellStyle1
        Me.p_ModeDetails.FillWeight = 1.0!
        Me.p_ModeDetails.Frozen = True
        Me.p_ModeDetails.HeaderText = "Details"
        Me.p_ModeDetails.MinimumWidth = 32
        Me.p_ModeDetails.Name = "p_ModeDetails"
        Me.p_ModeDetails.ReadOnly = True
        Me.p_ModeDetails.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_ModeDetails.Width = 60
        '
        'p_Vendor
        '
        Me.p_Vendor.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_Vendor.ContextMenuStrip = Me.CMS_DGV_Ports_Device
        Me.p_Vendor.Frozen = True
        Me.p_Vendor.HeaderText = "Vendor"
        Me.p_Vendor.MinimumWidth = 48
        Me.p_Vendor.Name = "p_Vendor"
        Me.p_Vendor.ReadOnly = True
        Me.p_Vendor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Vendor.Width = 180
        '
        'CMS_DGV_Ports_Device
        '
        Me.CMS_DGV_Ports_Device.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS_DGV_Ports_Device_Delete, Me.CMS_DGV_Ports_Device_ImportIODD})
        Me.CMS_DGV_Ports_Device.Name = "CSM_DGV_Ports_Device"
        Me.CMS_DGV_Ports_Device.Size = New System.Drawing.Size(142, 48)
        '
        'CMS_DGV_Ports_Device_Delete
        '
        Me.CMS_DGV_Ports_Device_Delete.Name = "CMS_DGV_Ports_Device_Delete"
        Me.CMS_DGV_Ports_Device_Delete.Size = New System.Drawing.Size(141, 22)
        Me.CMS_DGV_Ports_Device_Delete.Text = "Delete"
        '
        'CMS_DGV_Ports_Device_ImportIODD
        '
        Me.CMS_DGV_Ports_Device_ImportIODD.Name = "CMS_DGV_Ports_Device_ImportIODD"
        Me.CMS_DGV_Ports_Device_ImportIODD.Size = New System.Drawing.Size(141, 22)
        Me.CMS_DGV_Ports_Device_ImportIODD.Text = "Import IODD"
        Me.CMS_DGV_Ports_Device_ImportIODD.Visible = False
        '
        'p_Device
        '
        Me.p_Device.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_Device.ContextMenuStrip = Me.CMS_DGV_Ports_Device
        Me.p_Device.Frozen = True
        Me.p_Device.HeaderText = "Device"
        Me.p_Device.MinimumWidth = 32
        Me.p_Device.Name = "p_Device"
        Me.p_Device.ReadOnly = True
        Me.p_Device.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.p_Device.Width = 320
        '
        'p_Out
        '
        Me.p_Out.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_Out.FillWeight = 1.0!
        Me.p_Out.Frozen = True
        Me.p_Out.HeaderText = "O"
        Me.p_Out.MinimumWidth = 24
        Me.p_Out.Name = "p_Out"
        Me.p_Out.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Out.ToolTipText = "Digital Output"
        Me.p_Out.Width = 24
        '
        'p_Inp
        '
        Me.p_Inp.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.p_Inp.FillWeight = 1.0!
        Me.p_Inp.Frozen = True
        Me.p_Inp.HeaderText = " I"
        Me.p_Inp.MinimumWidth = 24
        Me.p_Inp.Name = "p_Inp"
        Me.p_Inp.ReadOnly = True
        Me.p_Inp.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.p_Inp.ToolTipText = "Digital Input"
        Me.p_Inp.Width = 24
        '
        'GB_PortConfig
        '
        Me.GB_PortConfig.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GB_PortConfig.Controls.Add(Me.GB_Identification)
        Me.GB_PortConfig.Controls.Add(Me.GB_DS)
        Me.GB_PortConfig.Controls.Add(Me.GB_ProcessData)
        Me.GB_PortConfig.Location = New System.Drawing.Point(3, 429)
        Me.GB_PortConfig.Name = "GB_PortConfig"
        Me.GB_PortConfig.Size = New System.Drawing.Size(938, 209)
        Me.GB_PortConfig.TabIndex = 0
        Me.GB_PortConfig.TabStop = False
        Me.GB_PortConfig.Text = "Port Config Details"
        '
        'GB_Identification
        '
        Me.GB_Identification.Controls.Add(Me.tb_SA)
        Me.GB_Identification.Controls.Add(Me.lbl_SA)
        Me.GB_Identification.Controls.Add(Me.lbl_0x)
        Me.GB_Identification.Controls.Add(Me.chk_Adapter)
        Me.GB_Identification.Controls.Add(Me.tb_UniqueId)
        Me.GB_Identification.Controls.Add(Me.lbl_UniqueId)
        Me.GB_Identification.Controls.Add(Me.tb_ProductID)
        Me.GB_Identification.Controls.Add(Me.lbl_IODD)
        Me.GB_Identification.Controls.Add(Me.tb_VendorID)
        Me.GB_Identification.Controls.Add(Me.tb_InspectionLevel)
        Me.GB_Identification.Controls.Add(Me.tb_DeviceID)
        Me.GB_Identification.Controls.Add(Me.tb_Serialnumber)
        Me.GB_Identification.Controls.Add(Me.tb_IODD)
        Me.GB_Identification.Controls.Add(Me.tb_IOLRevision)
        Me.GB_Identification.Controls.Add(Me.cb_InspectionLevel)
        Me.GB_Identification.Controls.Add(Me.lbl_VendorID)
        Me.GB_Identification.Controls.Add(Me.lbl_DeviceID)
        Me.GB_Identification.Controls.Add(Me.lbl_ProductID)
        Me.GB_Identification.Controls.Add(Me.lbl_Serialnumber)
        Me.GB_Identification.Controls.Add(Me.lbl_IOLRevision)
        Me.GB_Identification.Controls.Add(Me.lbl_InspectionLevel)
        Me.GB_Identification.Location = New System.Drawing.Point(6, 23)
        Me.GB_Identification.Name = "GB_Identification"
        Me.GB_Identification.Size = New System.Drawing.Size(924, 105)
        Me.GB_Identification.TabIndex = 41
        Me.GB_Identification.TabStop = False
        Me.GB_Identification.Text = "Device Identification"
        '
        'tb_SA
        '
        Me.tb_SA.Location = New System.Drawing.Point(876, 69)
        Me.tb_SA.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_SA.Name = "tb_SA"
        Me.tb_SA.ReadOnly = True
        Me.tb_SA.Size = New System.Drawing.Size(43, 20)
        Me.tb_SA.TabIndex = 16
        Me.tb_SA.TabStop = False
        '
        'lbl_SA
        '
        Me.lbl_SA.AutoSize = True
        Me.lbl_SA.Location = New System.Drawing.Point(809, 75)
        Me.lbl_SA.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_SA.Name = "lbl_SA"
        Me.lbl_SA.Size = New System.Drawing.Size(21, 13)
        Me.lbl_SA.TabIndex = 23
        Me.lbl_SA.Text = "SA"
        '
        'lbl_0x
        '
        Me.lbl_0x.AutoSize = True
        Me.lbl_0x.Location = New System.Drawing.Point(619, 72)
        Me.lbl_0x.Name = "lbl_0x"
        Me.lbl_0x.Size = New System.Drawing.Size(18, 13)
        Me.lbl_0x.TabIndex = 22
        Me.lbl_0x.Text = "0x"
        '
        'chk_Adapter
        '
        Me.chk_Adapter.AutoSize = True
        Me.chk_Adapter.Location = New System.Drawing.Point(84, 70)
        Me.chk_Adapter.Name = "chk_Adapter"
        Me.chk_Adapter.Size = New System.Drawing.Size(237, 17)
        Me.chk_Adapter.TabIndex = 14
        Me.chk_Adapter.Text = "is IO-Link Device @ IO-Link wireless adapter"
        Me.chk_Adapter.UseVisualStyleBackColor = True
        '
        'tb_UniqueId
        '
        Me.tb_UniqueId.Location = New System.Drawing.Point(652, 69)
        Me.tb_UniqueId.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_UniqueId.Name = "tb_UniqueId"
        Me.tb_UniqueId.ReadOnly = True
        Me.tb_UniqueId.Size = New System.Drawing.Size(153, 20)
        Me.tb_UniqueId.TabIndex = 15
        Me.tb_UniqueId.TabStop = False
        '
        'lbl_UniqueId
        '
        Me.lbl_UniqueId.AutoSize = True
        Me.lbl_UniqueId.Location = New System.Drawing.Point(505, 72)
        Me.lbl_UniqueId.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_UniqueId.Name = "lbl_UniqueId"
        Me.lbl_UniqueId.Size = New System.Drawing.Size(55, 13)
        Me.lbl_UniqueId.TabIndex = 19
        Me.lbl_UniqueId.Text = "Unique ID"
        '
        'tb_ProductID
        '
        Me.tb_ProductID.Location = New System.Drawing.Point(388, 21)
        Me.tb_ProductID.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_ProductID.Name = "tb_ProductID"
        Me.tb_ProductID.ReadOnly = True
        Me.tb_ProductID.Size = New System.Drawing.Size(113, 20)
        Me.tb_ProductID.TabIndex = 8
        Me.tb_ProductID.TabStop = False
        '
        'lbl_IODD
        '
        Me.lbl_IODD.AutoSize = True
        Me.lbl_IODD.Location = New System.Drawing.Point(5, 48)
        Me.lbl_IODD.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IODD.Name = "lbl_IODD"
        Me.lbl_IODD.Size = New System.Drawing.Size(34, 13)
        Me.lbl_IODD.TabIndex = 0
        Me.lbl_IODD.Text = "IODD"
        '
        'tb_VendorID
        '
        Me.tb_VendorID.Location = New System.Drawing.Point(84, 21)
        Me.tb_VendorID.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_VendorID.Name = "tb_VendorID"
        Me.tb_VendorID.ReadOnly = True
        Me.tb_VendorID.Size = New System.Drawing.Size(49, 20)
        Me.tb_VendorID.TabIndex = 6
        Me.tb_VendorID.TabStop = False
        Me.tb_VendorID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_InspectionLevel
        '
        Me.tb_InspectionLevel.Location = New System.Drawing.Point(811, 45)
        Me.tb_InspectionLevel.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_InspectionLevel.Name = "tb_InspectionLevel"
        Me.tb_InspectionLevel.ReadOnly = True
        Me.tb_InspectionLevel.Size = New System.Drawing.Size(108, 20)
        Me.tb_InspectionLevel.TabIndex = 12
        Me.tb_InspectionLevel.TabStop = False
        '
        'tb_DeviceID
        '
        Me.tb_DeviceID.Location = New System.Drawing.Point(215, 21)
        Me.tb_DeviceID.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_DeviceID.Name = "tb_DeviceID"
        Me.tb_DeviceID.ReadOnly = True
        Me.tb_DeviceID.Size = New System.Drawing.Size(75, 20)
        Me.tb_DeviceID.TabIndex = 7
        Me.tb_DeviceID.TabStop = False
        Me.tb_DeviceID.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_Serialnumber
        '
        Me.tb_Serialnumber.Location = New System.Drawing.Point(652, 21)
        Me.tb_Serialnumber.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_Serialnumber.Name = "tb_Serialnumber"
        Me.tb_Serialnumber.ReadOnly = True
        Me.tb_Serialnumber.Size = New System.Drawing.Size(267, 20)
        Me.tb_Serialnumber.TabIndex = 9
        Me.tb_Serialnumber.TabStop = False
        '
        'tb_IODD
        '
        Me.tb_IODD.Location = New System.Drawing.Point(84, 46)
        Me.tb_IODD.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IODD.Name = "tb_IODD"
        Me.tb_IODD.ReadOnly = True
        Me.tb_IODD.Size = New System.Drawing.Size(417, 20)
        Me.tb_IODD.TabIndex = 10
        Me.tb_IODD.TabStop = False
        '
        'tb_IOLRevision
        '
        Me.tb_IOLRevision.Location = New System.Drawing.Point(652, 45)
        Me.tb_IOLRevision.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_IOLRevision.Name = "tb_IOLRevision"
        Me.tb_IOLRevision.ReadOnly = True
        Me.tb_IOLRevision.Size = New System.Drawing.Size(35, 20)
        Me.tb_IOLRevision.TabIndex = 11
        Me.tb_IOLRevision.TabStop = False
        '
        'cb_InspectionLevel
        '
        Me.cb_InspectionLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_InspectionLevel.FormattingEnabled = True
        Me.cb_InspectionLevel.Location = New System.Drawing.Point(810, 46)
        Me.cb_InspectionLevel.Name = "cb_InspectionLevel"
        Me.cb_InspectionLevel.Size = New System.Drawing.Size(108, 21)
        Me.cb_InspectionLevel.TabIndex = 13
        '
        'lbl_VendorID
        '
        Me.lbl_VendorID.AutoSize = True
        Me.lbl_VendorID.Location = New System.Drawing.Point(5, 24)
        Me.lbl_VendorID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_VendorID.Name = "lbl_VendorID"
        Me.lbl_VendorID.Size = New System.Drawing.Size(55, 13)
        Me.lbl_VendorID.TabIndex = 0
        Me.lbl_VendorID.Text = "Vendor ID"
        '
        'lbl_DeviceID
        '
        Me.lbl_DeviceID.AutoSize = True
        Me.lbl_DeviceID.Location = New System.Drawing.Point(137, 24)
        Me.lbl_DeviceID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_DeviceID.Name = "lbl_DeviceID"
        Me.lbl_DeviceID.Size = New System.Drawing.Size(55, 13)
        Me.lbl_DeviceID.TabIndex = 0
        Me.lbl_DeviceID.Text = "Device ID"
        '
        'lbl_ProductID
        '
        Me.lbl_ProductID.AutoSize = True
        Me.lbl_ProductID.Location = New System.Drawing.Point(294, 24)
        Me.lbl_ProductID.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_ProductID.Name = "lbl_ProductID"
        Me.lbl_ProductID.Size = New System.Drawing.Size(58, 13)
        Me.lbl_ProductID.TabIndex = 17
        Me.lbl_ProductID.Text = "Product ID"
        '
        'lbl_Serialnumber
        '
        Me.lbl_Serialnumber.AutoSize = True
        Me.lbl_Serialnumber.Location = New System.Drawing.Point(505, 24)
        Me.lbl_Serialnumber.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_Serialnumber.Name = "lbl_Serialnumber"
        Me.lbl_Serialnumber.Size = New System.Drawing.Size(73, 13)
        Me.lbl_Serialnumber.TabIndex = 0
        Me.lbl_Serialnumber.Text = "Serial Number"
        '
        'lbl_IOLRevision
        '
        Me.lbl_IOLRevision.AutoSize = True
        Me.lbl_IOLRevision.Location = New System.Drawing.Point(505, 48)
        Me.lbl_IOLRevision.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_IOLRevision.Name = "lbl_IOLRevision"
        Me.lbl_IOLRevision.Size = New System.Drawing.Size(85, 13)
        Me.lbl_IOLRevision.TabIndex = 0
        Me.lbl_IOLRevision.Text = "IO-Link Revision"
        '
        'lbl_InspectionLevel
        '
        Me.lbl_InspectionLevel.AutoSize = True
        Me.lbl_InspectionLevel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lbl_InspectionLevel.Location = New System.Drawing.Point(691, 49)
        Me.lbl_InspectionLevel.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_InspectionLevel.Name = "lbl_InspectionLevel"
        Me.lbl_InspectionLevel.Size = New System.Drawing.Size(85, 13)
        Me.lbl_InspectionLevel.TabIndex = 0
        Me.lbl_InspectionLevel.Text = "Inspection Level"
        '
        'GB_DS
        '
        Me.GB_DS.Controls.Add(Me.tb_DS_Mode)
        Me.GB_DS.Controls.Add(Me.cmd_DS_Clear)
        Me.GB_DS.Controls.Add(Me.cmd_DS_Download)
        Me.GB_DS.Controls.Add(Me.cmd_DS_Upload)
        Me.GB_DS.Controls.Add(Me.cb_DS_Mode)
        Me.GB_DS.Controls.Add(Me.tb_DS_State)
        Me.GB_DS.Controls.Add(Me.lbl_DS_Mode)
        Me.GB_DS.Controls.Add(Me.lbl_DS_State)
        Me.GB_DS.Location = New System.Drawing.Point(490, 134)
        Me.GB_DS.Name = "GB_DS"
        Me.GB_DS.Size = New System.Drawing.Size(440, 69)
        Me.GB_DS.TabIndex = 40
        Me.GB_DS.TabStop = False
        Me.GB_DS.Text = "Data Storage"
        '
        'tb_DS_Mode
        '
        Me.tb_DS_Mode.Location = New System.Drawing.Point(77, 16)
        Me.tb_DS_Mode.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_DS_Mode.Name = "tb_DS_Mode"
        Me.tb_DS_Mode.ReadOnly = True
        Me.tb_DS_Mode.Size = New System.Drawing.Size(110, 20)
        Me.tb_DS_Mode.TabIndex = 21
        Me.tb_DS_Mode.TabStop = False
        '
        'cmd_DS_Clear
        '
        Me.cmd_DS_Clear.Location = New System.Drawing.Point(195, 13)
        Me.cmd_DS_Clear.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_DS_Clear.Name = "cmd_DS_Clear"
        Me.cmd_DS_Clear.Size = New System.Drawing.Size(76, 24)
        Me.cmd_DS_Clear.TabIndex = 23
        Me.cmd_DS_Clear.Text = "Clear"
        Me.cmd_DS_Clear.UseVisualStyleBackColor = True
        '
        'cmd_DS_Download
        '
        Me.cmd_DS_Download.Location = New System.Drawing.Point(354, 13)
        Me.cmd_DS_Download.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_DS_Download.Name = "cmd_DS_Download"
        Me.cmd_DS_Download.Size = New System.Drawing.Size(80, 24)
        Me.cmd_DS_Download.TabIndex = 25
        Me.cmd_DS_Download.Text = "Download"
        Me.cmd_DS_Download.UseVisualStyleBackColor = True
        Me.cmd_DS_Download.Visible = False
        '
        'cmd_DS_Upload
        '
        Me.cmd_DS_Upload.Location = New System.Drawing.Point(275, 13)
        Me.cmd_DS_Upload.Margin = New System.Windows.Forms.Padding(2)
        Me.cmd_DS_Upload.Name = "cmd_DS_Upload"
        Me.cmd_DS_Upload.Size = New System.Drawing.Size(76, 24)
        Me.cmd_DS_Upload.TabIndex = 24
        Me.cmd_DS_Upload.Text = "Upload"
        Me.cmd_DS_Upload.UseVisualStyleBackColor = True
        Me.cmd_DS_Upload.Visible = False
        '
        'cb_DS_Mode
        '
        Me.cb_DS_Mode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_DS_Mode.FormattingEnabled = True
        Me.cb_DS_Mode.Location = New System.Drawing.Point(77, 16)
        Me.cb_DS_Mode.Name = "cb_DS_Mode"
        Me.cb_DS_Mode.Size = New System.Drawing.Size(110, 21)
        Me.cb_DS_Mode.TabIndex = 22
        '
        'tb_DS_State
        '
        Me.tb_DS_State.Location = New System.Drawing.Point(77, 43)
        Me.tb_DS_State.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_DS_State.Name = "tb_DS_State"
        Me.tb_DS_State.ReadOnly = True
        Me.tb_DS_State.Size = New System.Drawing.Size(110, 20)
        Me.tb_DS_State.TabIndex = 14
        Me.tb_DS_State.TabStop = False
        Me.tb_DS_State.Visible = False
        '
        'lbl_DS_Mode
        '
        Me.lbl_DS_Mode.AutoSize = True
        Me.lbl_DS_Mode.Location = New System.Drawing.Point(21, 19)
        Me.lbl_DS_Mode.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_DS_Mode.Name = "lbl_DS_Mode"
        Me.lbl_DS_Mode.Size = New System.Drawing.Size(34, 13)
        Me.lbl_DS_Mode.TabIndex = 0
        Me.lbl_DS_Mode.Text = "Mode"
        '
        'lbl_DS_State
        '
        Me.lbl_DS_State.AutoSize = True
        Me.lbl_DS_State.Location = New System.Drawing.Point(21, 46)
        Me.lbl_DS_State.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_DS_State.Name = "lbl_DS_State"
        Me.lbl_DS_State.Size = New System.Drawing.Size(32, 13)
        Me.lbl_DS_State.TabIndex = 0
        Me.lbl_DS_State.Text = "State"
        Me.lbl_DS_State.Visible = False
        '
        'GB_ProcessData
        '
        Me.GB_ProcessData.Controls.Add(Me.tb_CPDL_I)
        Me.GB_ProcessData.Controls.Add(Me.tb_DPDL_I)
        Me.GB_ProcessData.Controls.Add(Me.tb_DPDL_O)
        Me.GB_ProcessData.Controls.Add(Me.tb_CPDL_O)
        Me.GB_ProcessData.Controls.Add(Me.lbl_Input)
        Me.GB_ProcessData.Controls.Add(Me.lbl_Output)
        Me.GB_ProcessData.Controls.Add(Me.lbl_InputDev)
        Me.GB_ProcessData.Controls.Add(Me.lbl_OutputDev)
        Me.GB_ProcessData.Location = New System.Drawing.Point(5, 134)
        Me.GB_ProcessData.Name = "GB_ProcessData"
        Me.GB_ProcessData.Size = New System.Drawing.Size(479, 69)
        Me.GB_ProcessData.TabIndex = 39
        Me.GB_ProcessData.TabStop = False
        Me.GB_ProcessData.Text = "Process Data"
        '
        'tb_CPDL_I
        '
        Me.tb_CPDL_I.Location = New System.Drawing.Point(204, 18)
        Me.tb_CPDL_I.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_CPDL_I.Name = "tb_CPDL_I"
        Me.tb_CPDL_I.ReadOnly = True
        Me.tb_CPDL_I.Size = New System.Drawing.Size(40, 20)
        Me.tb_CPDL_I.TabIndex = 17
        Me.tb_CPDL_I.TabStop = False
        Me.tb_CPDL_I.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_DPDL_I
        '
        Me.tb_DPDL_I.Location = New System.Drawing.Point(432, 20)
        Me.tb_DPDL_I.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_DPDL_I.Name = "tb_DPDL_I"
        Me.tb_DPDL_I.ReadOnly = True
        Me.tb_DPDL_I.Size = New System.Drawing.Size(40, 20)
        Me.tb_DPDL_I.TabIndex = 19
        Me.tb_DPDL_I.TabStop = False
        Me.tb_DPDL_I.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_DPDL_O
        '
        Me.tb_DPDL_O.Location = New System.Drawing.Point(432, 44)
        Me.tb_DPDL_O.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_DPDL_O.Name = "tb_DPDL_O"
        Me.tb_DPDL_O.ReadOnly = True
        Me.tb_DPDL_O.Size = New System.Drawing.Size(40, 20)
        Me.tb_DPDL_O.TabIndex = 20
        Me.tb_DPDL_O.TabStop = False
        Me.tb_DPDL_O.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb_CPDL_O
        '
        Me.tb_CPDL_O.Location = New System.Drawing.Point(204, 46)
        Me.tb_CPDL_O.Margin = New System.Windows.Forms.Padding(2)
        Me.tb_CPDL_O.Name = "tb_CPDL_O"
        Me.tb_CPDL_O.ReadOnly = True
        Me.tb_CPDL_O.Size = New System.Drawing.Size(40, 20)
        Me.tb_CPDL_O.TabIndex = 18
        Me.tb_CPDL_O.TabStop = False
        Me.tb_CPDL_O.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl_Input
        '
        Me.lbl_Input.AutoSize = True
        Me.lbl_Input.Location = New System.Drawing.Point(5, 21)
        Me.lbl_Input.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_Input.Name = "lbl_Input"
        Me.lbl_Input.Size = New System.Drawing.Size(121, 13)
        Me.lbl_Input.TabIndex = 0
        Me.lbl_Input.Text = "Configured Input Length"
        '
        'lbl_Output
        '
        Me.lbl_Output.AutoSize = True
        Me.lbl_Output.Location = New System.Drawing.Point(5, 47)
        Me.lbl_Output.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_Output.Name = "lbl_Output"
        Me.lbl_Output.Size = New System.Drawing.Size(129, 13)
        Me.lbl_Output.TabIndex = 0
        Me.lbl_Output.Text = "Configured Output Length"
        '
        'lbl_InputDev
        '
        Me.lbl_InputDev.AutoSize = True
        Me.lbl_InputDev.Location = New System.Drawing.Point(248, 23)
        Me.lbl_InputDev.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_InputDev.Name = "lbl_InputDev"
        Me.lbl_InputDev.Size = New System.Drawing.Size(104, 13)
        Me.lbl_InputDev.TabIndex = 0
        Me.lbl_InputDev.Text = "Device Input Length"
        '
        'lbl_OutputDev
        '
        Me.lbl_OutputDev.AutoSize = True
        Me.lbl_OutputDev.Location = New System.Drawing.Point(248, 46)
        Me.lbl_OutputDev.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lbl_OutputDev.Name = "lbl_OutputDev"
        Me.lbl_OutputDev.Size = New System.Drawing.Size(112, 13)
        Me.lbl_OutputDev.TabIndex = 12
        Me.lbl_OutputDev.Text = "Device Output Length"
        '
        'TimerSIO
        '
        Me.TimerSIO.Interval = 1000
        '
        'ucMaster
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.GB_Ports)
        Me.Controls.Add(Me.GB_Master)
        Me.Controls.Add(Me.GB_Vendor)
        Me.Controls.Add(Me.GB_PortConfig)
        Me.Name = "ucMaster"
        Me.Size = New System.Drawing.Size(944, 641)
        Me.GB_Vendor.ResumeLayout(False)
        Me.GB_Vendor.PerformLayout()
        CType(Me.Pb_Vendor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_Master.ResumeLayout(False)
        Me.GB_Master.PerformLayout()
        CType(Me.Pb_BusType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Pb_Master, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GB_Ports.ResumeLayout(False)
        Me.GB_Ports.PerformLayout()
        CType(Me.DGV_Ports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_DGV_Ports_Device.ResumeLayout(False)
        Me.GB_PortConfig.ResumeLayout(False)
        Me.GB_Identification.ResumeLayout(False)
        Me.GB_Identification.PerformLayout()
        Me.GB_DS.ResumeLayout(False)
        Me.GB_DS.PerformLayout()
        Me.GB_ProcessData.ResumeLayout(False)
        Me.GB_ProcessData.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
