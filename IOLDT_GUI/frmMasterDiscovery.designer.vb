<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMasterDiscovery
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMasterDiscovery))
        Me.DGV = New System.Windows.Forms.DataGridView
        Me.CMSDGV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMSDGV_Assign = New System.Windows.Forms.ToolStripMenuItem
        Me.CMSDGV_Blink = New System.Windows.Forms.ToolStripMenuItem
        Me.CMSDGV_ChangeNetworkParameters = New System.Windows.Forms.ToolStripMenuItem
        Me.TS = New System.Windows.Forms.ToolStrip
        Me.TSB_Repeat = New System.Windows.Forms.ToolStripButton
        Me.TSB_IP = New System.Windows.Forms.ToolStripButton
        Me.TSB_Assign = New System.Windows.Forms.ToolStripButton
        Me.TSB_Sep = New System.Windows.Forms.ToolStripSeparator
        Me.TSB_Progress = New System.Windows.Forms.ToolStripProgressBar
        Me.TimerProgress = New System.Windows.Forms.Timer(Me.components)
        Me.DGVC_Fieldbus = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGVC_VendorName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGVC_ProductName = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGVC_Address = New System.Windows.Forms.DataGridViewTextBoxColumn
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMSDGV.SuspendLayout()
        Me.TS.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGV
        '
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.AllowUserToDeleteRows = False
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGV.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGVC_Fieldbus, Me.DGVC_VendorName, Me.DGVC_ProductName, Me.DGVC_Address})
        Me.DGV.ContextMenuStrip = Me.CMSDGV
        Me.DGV.Location = New System.Drawing.Point(0, 28)
        Me.DGV.Name = "DGV"
        Me.DGV.ReadOnly = True
        Me.DGV.RowHeadersVisible = False
        Me.DGV.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGV.Size = New System.Drawing.Size(727, 444)
        Me.DGV.TabIndex = 0
        '
        'CMSDGV
        '
        Me.CMSDGV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMSDGV_Assign, Me.CMSDGV_Blink, Me.CMSDGV_ChangeNetworkParameters})
        Me.CMSDGV.Name = "CMSDGV"
        Me.CMSDGV.Size = New System.Drawing.Size(226, 70)
        '
        'CMSDGV_Assign
        '
        Me.CMSDGV_Assign.Name = "CMSDGV_Assign"
        Me.CMSDGV_Assign.Size = New System.Drawing.Size(225, 22)
        Me.CMSDGV_Assign.Text = "Assign"
        '
        'CMSDGV_Blink
        '
        Me.CMSDGV_Blink.Name = "CMSDGV_Blink"
        Me.CMSDGV_Blink.Size = New System.Drawing.Size(225, 22)
        Me.CMSDGV_Blink.Text = "Blink"
        '
        'CMSDGV_ChangeNetworkParameters
        '
        Me.CMSDGV_ChangeNetworkParameters.Name = "CMSDGV_ChangeNetworkParameters"
        Me.CMSDGV_ChangeNetworkParameters.Size = New System.Drawing.Size(225, 22)
        Me.CMSDGV_ChangeNetworkParameters.Text = "Change Network Parameters"
        Me.CMSDGV_ChangeNetworkParameters.Visible = False
        '
        'TS
        '
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSB_Repeat, Me.TSB_IP, Me.TSB_Assign, Me.TSB_Sep, Me.TSB_Progress})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Size = New System.Drawing.Size(727, 25)
        Me.TS.TabIndex = 1
        Me.TS.Text = "Search Master"
        '
        'TSB_Repeat
        '
        Me.TSB_Repeat.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Repeat.Image = My.Resources.Resources.SearchMaster_Repeat
        Me.TSB_Repeat.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Repeat.Name = "TSB_Repeat"
        Me.TSB_Repeat.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Repeat.Text = "Repeat Searching"
        Me.TSB_Repeat.ToolTipText = "Repeat Searching"
        '
        'TSB_IP
        '
        Me.TSB_IP.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_IP.Image = My.Resources.Resources.SearchMaster_IP
        Me.TSB_IP.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_IP.Name = "TSB_IP"
        Me.TSB_IP.Size = New System.Drawing.Size(23, 22)
        Me.TSB_IP.Text = "Search IP Address"
        '
        'TSB_Assign
        '
        Me.TSB_Assign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Assign.Image = My.Resources.Resources.SearchMaster_Assign
        Me.TSB_Assign.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Assign.Name = "TSB_Assign"
        Me.TSB_Assign.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Assign.Text = "Assign to topology"
        '
        'TSB_Sep
        '
        Me.TSB_Sep.Name = "TSB_Sep"
        Me.TSB_Sep.Size = New System.Drawing.Size(6, 25)
        '
        'TSB_Progress
        '
        Me.TSB_Progress.Name = "TSB_Progress"
        Me.TSB_Progress.Size = New System.Drawing.Size(100, 22)
        '
        'DGVC_Fieldbus
        '
        Me.DGVC_Fieldbus.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DGVC_Fieldbus.Frozen = True
        Me.DGVC_Fieldbus.HeaderText = "Interface"
        Me.DGVC_Fieldbus.MinimumWidth = 120
        Me.DGVC_Fieldbus.Name = "DGVC_Fieldbus"
        Me.DGVC_Fieldbus.ReadOnly = True
        Me.DGVC_Fieldbus.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVC_Fieldbus.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGVC_Fieldbus.Width = 120
        '
        'DGVC_VendorName
        '
        Me.DGVC_VendorName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGVC_VendorName.FillWeight = 50.0!
        Me.DGVC_VendorName.HeaderText = "Vendor Name"
        Me.DGVC_VendorName.MinimumWidth = 10
        Me.DGVC_VendorName.Name = "DGVC_VendorName"
        Me.DGVC_VendorName.ReadOnly = True
        Me.DGVC_VendorName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGVC_ProductName
        '
        Me.DGVC_ProductName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGVC_ProductName.HeaderText = "Device Name"
        Me.DGVC_ProductName.MinimumWidth = 100
        Me.DGVC_ProductName.Name = "DGVC_ProductName"
        Me.DGVC_ProductName.ReadOnly = True
        Me.DGVC_ProductName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGVC_Address
        '
        Me.DGVC_Address.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.DGVC_Address.HeaderText = "Address"
        Me.DGVC_Address.MinimumWidth = 100
        Me.DGVC_Address.Name = "DGVC_Address"
        Me.DGVC_Address.ReadOnly = True
        Me.DGVC_Address.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGVC_Address.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'frmMasterDiscovery
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(727, 472)
        Me.Controls.Add(Me.TS)
        Me.Controls.Add(Me.DGV)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMasterDiscovery"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Master Discovery"
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMSDGV.ResumeLayout(False)
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents CMSDGV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMSDGV_Assign As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMSDGV_Blink As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMSDGV_ChangeNetworkParameters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS As System.Windows.Forms.ToolStrip
    Friend WithEvents TSB_Repeat As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_IP As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Assign As System.Windows.Forms.ToolStripButton
    Friend WithEvents TSB_Sep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSB_Progress As System.Windows.Forms.ToolStripProgressBar
    Friend WithEvents TimerProgress As System.Windows.Forms.Timer
    Friend WithEvents DGVC_Fieldbus As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVC_VendorName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVC_ProductName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGVC_Address As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
