<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmCheckIOLConfig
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
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        DataGridViewCellStyle7 = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCheckIOLConfig))
        Me.DGV_Config = New System.Windows.Forms.DataGridView
        Me.Port = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.InspectionLevel = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Config = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CRev = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.online = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ORev = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.cmdOk = New System.Windows.Forms.Button
        Me.cmdAbbruch = New System.Windows.Forms.Button
        CType(Me.DGV_Config, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV_Config
        '
        Me.DGV_Config.AllowUserToAddRows = False
        Me.DGV_Config.AllowUserToDeleteRows = False
        Me.DGV_Config.AllowUserToResizeColumns = False
        Me.DGV_Config.AllowUserToResizeRows = False
        Me.DGV_Config.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or ((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right))), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Config.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DGV_Config.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Config.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Port, Me.InspectionLevel, Me.Config, Me.CRev, Me.online, Me.ORev})
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_Config.DefaultCellStyle = DataGridViewCellStyle8
        Me.DGV_Config.Location = New System.Drawing.Point(8, 1)
        Me.DGV_Config.Name = "DGV_Config"
        Me.DGV_Config.ReadOnly = True
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle9.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle9.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle9.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle9.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle9.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle9.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV_Config.RowHeadersDefaultCellStyle = DataGridViewCellStyle9
        Me.DGV_Config.RowHeadersVisible = False
        Me.DGV_Config.RowTemplate.Height = 24
        Me.DGV_Config.Size = New System.Drawing.Size(827, 124)
        Me.DGV_Config.TabIndex = 0
        '
        'Port
        '
        Me.Port.HeaderText = "Port"
        Me.Port.MinimumWidth = 50
        Me.Port.Name = "Port"
        Me.Port.ReadOnly = True
        Me.Port.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Port.Width = 50
        '
        'InspectionLevel
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.InspectionLevel.DefaultCellStyle = DataGridViewCellStyle7
        Me.InspectionLevel.FillWeight = 40.0!
        Me.InspectionLevel.HeaderText = "  IL"
        Me.InspectionLevel.MinimumWidth = 40
        Me.InspectionLevel.Name = "InspectionLevel"
        Me.InspectionLevel.ReadOnly = True
        Me.InspectionLevel.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.InspectionLevel.ToolTipText = "Inspection Level"
        Me.InspectionLevel.Width = 40
        '
        'Config
        '
        Me.Config.HeaderText = "Engineering"
        Me.Config.MinimumWidth = 320
        Me.Config.Name = "Config"
        Me.Config.ReadOnly = True
        Me.Config.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Config.Width = 320
        '
        'CRev
        '
        Me.CRev.HeaderText = "Rev"
        Me.CRev.MinimumWidth = 30
        Me.CRev.Name = "CRev"
        Me.CRev.ReadOnly = True
        Me.CRev.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.CRev.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CRev.Width = 30
        '
        'online
        '
        Me.online.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.online.HeaderText = "IO-Link Master"
        Me.online.MinimumWidth = 320
        Me.online.Name = "online"
        Me.online.ReadOnly = True
        Me.online.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ORev
        '
        Me.ORev.HeaderText = "Rev"
        Me.ORev.MinimumWidth = 30
        Me.ORev.Name = "ORev"
        Me.ORev.ReadOnly = True
        Me.ORev.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.ORev.Width = 30
        '
        'cmdOk
        '
        Me.cmdOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdOk.Location = New System.Drawing.Point(313, 131)
        Me.cmdOk.Name = "cmdOk"
        Me.cmdOk.Size = New System.Drawing.Size(405, 24)
        Me.cmdOk.TabIndex = 1
        Me.cmdOk.Text = "Takeover devices  into engineering"
        Me.cmdOk.UseVisualStyleBackColor = True
        '
        'cmdAbbruch
        '
        Me.cmdAbbruch.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAbbruch.Location = New System.Drawing.Point(724, 131)
        Me.cmdAbbruch.Name = "cmdAbbruch"
        Me.cmdAbbruch.Size = New System.Drawing.Size(111, 24)
        Me.cmdAbbruch.TabIndex = 2
        Me.cmdAbbruch.Text = "Exit"
        Me.cmdAbbruch.UseVisualStyleBackColor = True
        '
        'frmCheckIOLConfig
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(842, 160)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdAbbruch)
        Me.Controls.Add(Me.cmdOk)
        Me.Controls.Add(Me.DGV_Config)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCheckIOLConfig"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Devices"
        Me.TopMost = True
        CType(Me.DGV_Config, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGV_Config As System.Windows.Forms.DataGridView
    Friend WithEvents cmdOk As System.Windows.Forms.Button
    Friend WithEvents cmdAbbruch As System.Windows.Forms.Button
    Friend WithEvents Port As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents InspectionLevel As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Config As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CRev As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents online As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ORev As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
