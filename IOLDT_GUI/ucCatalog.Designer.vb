<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucCatalog
    Inherits System.Windows.Forms.UserControl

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
        Me.components = New System.ComponentModel.Container()
        Me.lblCatalog = New System.Windows.Forms.Label()
        Me.tbDeviceDescription = New System.Windows.Forms.TextBox()
        Me.TVCatalog = New System.Windows.Forms.TreeView()
        Me.CMS_TV = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_ExpandAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Delete = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_Sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Import = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ImportIOLM = New System.Windows.Forms.ToolStripMenuItem()
        Me.PBDevicePicture = New System.Windows.Forms.PictureBox()
        Me.CMS_Catalog = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_Import1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_ImportIOLM1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.TSM_CTG_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TSM_Filter = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdFilter = New System.Windows.Forms.Button()
        Me.PanelFilter = New System.Windows.Forms.Panel()
        Me.CMS_TV.SuspendLayout()
        CType(Me.PBDevicePicture, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CMS_Catalog.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblCatalog
        '
        Me.lblCatalog.AutoSize = True
        Me.lblCatalog.Location = New System.Drawing.Point(2, 5)
        Me.lblCatalog.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblCatalog.Name = "lblCatalog"
        Me.lblCatalog.Size = New System.Drawing.Size(43, 13)
        Me.lblCatalog.TabIndex = 8
        Me.lblCatalog.Text = "Catalog"
        '
        'tbDeviceDescription
        '
        Me.tbDeviceDescription.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbDeviceDescription.Location = New System.Drawing.Point(59, 298)
        Me.tbDeviceDescription.Multiline = True
        Me.tbDeviceDescription.Name = "tbDeviceDescription"
        Me.tbDeviceDescription.ReadOnly = True
        Me.tbDeviceDescription.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tbDeviceDescription.Size = New System.Drawing.Size(128, 49)
        Me.tbDeviceDescription.TabIndex = 12
        '
        'TVCatalog
        '
        Me.TVCatalog.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TVCatalog.ContextMenuStrip = Me.CMS_TV
        Me.TVCatalog.HideSelection = False
        Me.TVCatalog.Location = New System.Drawing.Point(8, 31)
        Me.TVCatalog.Margin = New System.Windows.Forms.Padding(2)
        Me.TVCatalog.Name = "TVCatalog"
        Me.TVCatalog.Size = New System.Drawing.Size(182, 262)
        Me.TVCatalog.TabIndex = 9
        Me.TVCatalog.TabStop = False
        '
        'CMS_TV
        '
        Me.CMS_TV.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_ExpandAll, Me.TSM_Sep1, Me.TSM_Delete, Me.TSM_Sep2, Me.TSM_Import, Me.TSM_ImportIOLM})
        Me.CMS_TV.Name = "ContextMenuStripCatalog"
        Me.CMS_TV.Size = New System.Drawing.Size(143, 104)
        '
        'TSM_ExpandAll
        '
        Me.TSM_ExpandAll.Name = "TSM_ExpandAll"
        Me.TSM_ExpandAll.Size = New System.Drawing.Size(142, 22)
        Me.TSM_ExpandAll.Text = "Expand all"
        '
        'TSM_Sep1
        '
        Me.TSM_Sep1.Name = "TSM_Sep1"
        Me.TSM_Sep1.Size = New System.Drawing.Size(139, 6)
        '
        'TSM_Delete
        '
        Me.TSM_Delete.Name = "TSM_Delete"
        Me.TSM_Delete.Size = New System.Drawing.Size(142, 22)
        Me.TSM_Delete.Text = "Delete"
        '
        'TSM_Sep2
        '
        Me.TSM_Sep2.Name = "TSM_Sep2"
        Me.TSM_Sep2.Size = New System.Drawing.Size(139, 6)
        '
        'TSM_Import
        '
        Me.TSM_Import.Name = "TSM_Import"
        Me.TSM_Import.Size = New System.Drawing.Size(142, 22)
        Me.TSM_Import.Text = "Import IODD"
        '
        'TSM_ImportIOLM
        '
        Me.TSM_ImportIOLM.Name = "TSM_ImportIOLM"
        Me.TSM_ImportIOLM.Size = New System.Drawing.Size(142, 22)
        Me.TSM_ImportIOLM.Text = "Import IOLM"
        '
        'PBDevicePicture
        '
        Me.PBDevicePicture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.PBDevicePicture.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.PBDevicePicture.Location = New System.Drawing.Point(5, 298)
        Me.PBDevicePicture.Name = "PBDevicePicture"
        Me.PBDevicePicture.Size = New System.Drawing.Size(48, 48)
        Me.PBDevicePicture.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PBDevicePicture.TabIndex = 11
        Me.PBDevicePicture.TabStop = False
        '
        'CMS_Catalog
        '
        Me.CMS_Catalog.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_Import1, Me.TSM_ImportIOLM1, Me.TSM_CTG_Sep1, Me.TSM_Filter})
        Me.CMS_Catalog.Name = "ContextMenuStripCatalog"
        Me.CMS_Catalog.Size = New System.Drawing.Size(143, 76)
        '
        'TSM_Import1
        '
        Me.TSM_Import1.Name = "TSM_Import1"
        Me.TSM_Import1.Size = New System.Drawing.Size(142, 22)
        Me.TSM_Import1.Text = "Import IODD"
        '
        'TSM_ImportIOLM1
        '
        Me.TSM_ImportIOLM1.Name = "TSM_ImportIOLM1"
        Me.TSM_ImportIOLM1.Size = New System.Drawing.Size(142, 22)
        Me.TSM_ImportIOLM1.Text = "Import IOLM"
        '
        'TSM_CTG_Sep1
        '
        Me.TSM_CTG_Sep1.Name = "TSM_CTG_Sep1"
        Me.TSM_CTG_Sep1.Size = New System.Drawing.Size(139, 6)
        '
        'TSM_Filter
        '
        Me.TSM_Filter.Name = "TSM_Filter"
        Me.TSM_Filter.Size = New System.Drawing.Size(142, 22)
        Me.TSM_Filter.Text = "Apply Filter"
        '
        'cmdFilter
        '
        Me.cmdFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFilter.Location = New System.Drawing.Point(98, 3)
        Me.cmdFilter.Name = "cmdFilter"
        Me.cmdFilter.Size = New System.Drawing.Size(89, 24)
        Me.cmdFilter.TabIndex = 13
        Me.cmdFilter.Text = "Filter"
        Me.cmdFilter.UseVisualStyleBackColor = True
        '
        'PanelFilter
        '
        Me.PanelFilter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PanelFilter.BackColor = System.Drawing.Color.Red
        Me.PanelFilter.Location = New System.Drawing.Point(86, 21)
        Me.PanelFilter.Name = "PanelFilter"
        Me.PanelFilter.Size = New System.Drawing.Size(6, 6)
        Me.PanelFilter.TabIndex = 15
        Me.PanelFilter.Visible = False
        '
        'ucCatalog
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ContextMenuStrip = Me.CMS_Catalog
        Me.Controls.Add(Me.lblCatalog)
        Me.Controls.Add(Me.tbDeviceDescription)
        Me.Controls.Add(Me.PanelFilter)
        Me.Controls.Add(Me.PBDevicePicture)
        Me.Controls.Add(Me.cmdFilter)
        Me.Controls.Add(Me.TVCatalog)
        Me.Name = "ucCatalog"
        Me.Size = New System.Drawing.Size(190, 350)
        Me.CMS_TV.ResumeLayout(False)
        CType(Me.PBDevicePicture, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CMS_Catalog.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblCatalog As System.Windows.Forms.Label
    Friend WithEvents tbDeviceDescription As System.Windows.Forms.TextBox
    Friend WithEvents TVCatalog As System.Windows.Forms.TreeView
    Friend WithEvents PBDevicePicture As System.Windows.Forms.PictureBox
    Friend WithEvents CMS_TV As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_Import As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CMS_Catalog As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TSM_Import1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_ExpandAll As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_ImportIOLM As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_ImportIOLM1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TSM_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_CTG_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TSM_Filter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdFilter As System.Windows.Forms.Button
    Friend WithEvents PanelFilter As System.Windows.Forms.Panel

End Class
