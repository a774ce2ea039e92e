<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucStructuredTable
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle40 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle41 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle42 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.DGV = New System.Windows.Forms.DataGridView()
        Me.HeaderName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.RW = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Value = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Bool = New System.Windows.Forms.DataGridViewImageColumn()
        Me.State = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Unit = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TimerProcessData = New System.Windows.Forms.Timer(Me.components)
        Me.TimerConti = New System.Windows.Forms.Timer(Me.components)
        Me.Watchdog = New System.Windows.Forms.Timer(Me.components)
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DGV
        '
        Me.DGV.AllowDrop = True
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.AllowUserToDeleteRows = False
        Me.DGV.AllowUserToOrderColumns = True
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.BackgroundColor = System.Drawing.SystemColors.Control
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.HeaderName, Me.RW, Me.Value, Me.Bool, Me.State, Me.Unit})
        Me.DGV.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnKeystroke
        Me.DGV.Location = New System.Drawing.Point(0, 0)
        Me.DGV.MultiSelect = False
        Me.DGV.Name = "DGV"
        Me.DGV.RowHeadersVisible = False
        Me.DGV.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGV.ShowCellErrors = False
        Me.DGV.ShowRowErrors = False
        Me.DGV.Size = New System.Drawing.Size(930, 584)
        Me.DGV.TabIndex = 0
        '
        'HeaderName
        '
        Me.HeaderName.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.HeaderName.HeaderText = "Name"
        Me.HeaderName.MinimumWidth = 100
        Me.HeaderName.Name = "HeaderName"
        Me.HeaderName.ReadOnly = True
        Me.HeaderName.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'RW
        '
        DataGridViewCellStyle40.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.RW.DefaultCellStyle = DataGridViewCellStyle40
        Me.RW.HeaderText = "R/W"
        Me.RW.Name = "RW"
        Me.RW.ReadOnly = True
        Me.RW.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.RW.Width = 40
        '
        'Value
        '
        Me.Value.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.Value.FillWeight = 60.0!
        Me.Value.HeaderText = "Value"
        Me.Value.MinimumWidth = 100
        Me.Value.Name = "Value"
        Me.Value.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Bool
        '
        Me.Bool.HeaderText = ""
        Me.Bool.MinimumWidth = 24
        Me.Bool.Name = "Bool"
        Me.Bool.ReadOnly = True
        Me.Bool.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Bool.ToolTipText = "Boolean Value"
        Me.Bool.Width = 24
        '
        'State
        '
        DataGridViewCellStyle41.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.State.DefaultCellStyle = DataGridViewCellStyle41
        Me.State.HeaderText = "State"
        Me.State.Name = "State"
        Me.State.ReadOnly = True
        Me.State.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.State.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.State.Width = 40
        '
        'Unit
        '
        DataGridViewCellStyle42.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Unit.DefaultCellStyle = DataGridViewCellStyle42
        Me.Unit.HeaderText = "Unit"
        Me.Unit.Name = "Unit"
        Me.Unit.ReadOnly = True
        Me.Unit.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Unit.Width = 80
        '
        'TimerProcessData
        '
        Me.TimerProcessData.Interval = 200
        '
        'TimerConti
        '
        '
        'Watchdog
        '
        '
        'ucStructuredTable
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.DGV)
        Me.Name = "ucStructuredTable"
        Me.Size = New System.Drawing.Size(930, 584)
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents TimerProcessData As System.Windows.Forms.Timer
    Friend WithEvents HeaderName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RW As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Bool As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents State As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Unit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TimerConti As System.Windows.Forms.Timer
    Friend WithEvents Watchdog As System.Windows.Forms.Timer
End Class
