<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucTopology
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
        Me.components = New System.ComponentModel.Container
        Me.lblTopology = New System.Windows.Forms.Label
        Me.TVTopology = New System.Windows.Forms.TreeView
        Me.CMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMS_Delete = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS1 = New System.Windows.Forms.ToolStripSeparator
        Me.CMS_SearchMasters = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS2 = New System.Windows.Forms.ToolStripSeparator
        Me.CMS_ExpandAll = New System.Windows.Forms.ToolStripMenuItem
        Me.CMS_ShowEmptyPorts = New System.Windows.Forms.ToolStripMenuItem
        Me.cmdSearchMaster = New System.Windows.Forms.Button
        Me.CMS.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTopology
        '
        Me.lblTopology.AutoSize = True
        Me.lblTopology.Location = New System.Drawing.Point(2, 5)
        Me.lblTopology.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTopology.Name = "lblTopology"
        Me.lblTopology.Size = New System.Drawing.Size(51, 13)
        Me.lblTopology.TabIndex = 10
        Me.lblTopology.Text = "Topology"
        '
        'TVTopology
        '
        Me.TVTopology.AllowDrop = True
        Me.TVTopology.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TVTopology.ContextMenuStrip = Me.CMS
        Me.TVTopology.HideSelection = False
        Me.TVTopology.Location = New System.Drawing.Point(5, 29)
        Me.TVTopology.Margin = New System.Windows.Forms.Padding(2)
        Me.TVTopology.Name = "TVTopology"
        Me.TVTopology.Size = New System.Drawing.Size(175, 292)
        Me.TVTopology.TabIndex = 11
        Me.TVTopology.TabStop = False
        '
        'CMS
        '
        Me.CMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMS_Delete, Me.CMS1, Me.CMS_SearchMasters, Me.CMS2, Me.CMS_ExpandAll, Me.CMS_ShowEmptyPorts})
        Me.CMS.Name = "CMS_TV"
        Me.CMS.Size = New System.Drawing.Size(171, 104)
        '
        'CMS_Delete
        '
        Me.CMS_Delete.Name = "CMS_Delete"
        Me.CMS_Delete.Size = New System.Drawing.Size(170, 22)
        Me.CMS_Delete.Text = "Delete"
        '
        'CMS1
        '
        Me.CMS1.Name = "CMS1"
        Me.CMS1.Size = New System.Drawing.Size(167, 6)
        '
        'CMS_SearchMasters
        '
        Me.CMS_SearchMasters.Name = "CMS_SearchMasters"
        Me.CMS_SearchMasters.Size = New System.Drawing.Size(170, 22)
        Me.CMS_SearchMasters.Text = "Search Masters"
        '
        'CMS2
        '
        Me.CMS2.Name = "CMS2"
        Me.CMS2.Size = New System.Drawing.Size(167, 6)
        '
        'CMS_ExpandAll
        '
        Me.CMS_ExpandAll.Name = "CMS_ExpandAll"
        Me.CMS_ExpandAll.Size = New System.Drawing.Size(170, 22)
        Me.CMS_ExpandAll.Text = "Expand All"
        '
        'CMS_ShowEmptyPorts
        '
        Me.CMS_ShowEmptyPorts.Name = "CMS_ShowEmptyPorts"
        Me.CMS_ShowEmptyPorts.Size = New System.Drawing.Size(170, 22)
        Me.CMS_ShowEmptyPorts.Text = "Show empty Ports"
        '
        'cmdSearchMaster
        '
        Me.cmdSearchMaster.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSearchMaster.Location = New System.Drawing.Point(86, 2)
        Me.cmdSearchMaster.Name = "cmdSearchMaster"
        Me.cmdSearchMaster.Size = New System.Drawing.Size(94, 24)
        Me.cmdSearchMaster.TabIndex = 12
        Me.cmdSearchMaster.Text = "Search Master"
        Me.cmdSearchMaster.UseVisualStyleBackColor = True
        '
        'ucTopology
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.cmdSearchMaster)
        Me.Controls.Add(Me.lblTopology)
        Me.Controls.Add(Me.TVTopology)
        Me.Name = "ucTopology"
        Me.Size = New System.Drawing.Size(183, 329)
        Me.CMS.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblTopology As System.Windows.Forms.Label
    Friend WithEvents TVTopology As System.Windows.Forms.TreeView
    Friend WithEvents CMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_SearchMasters As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_ExpandAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_ShowEmptyPorts As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CMS2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents cmdSearchMaster As System.Windows.Forms.Button
End Class
