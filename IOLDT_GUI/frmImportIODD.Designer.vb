<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImportIODD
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
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmImportIODD))
        Me.cmdSearchFolder = New System.Windows.Forms.Button
        Me.lblPath = New System.Windows.Forms.Label
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog
        Me.lblVendorID = New System.Windows.Forms.Label
        Me.lblDeviceId = New System.Windows.Forms.Label
        Me.lblSearchText = New System.Windows.Forms.Label
        Me.tbVendorId = New System.Windows.Forms.TextBox
        Me.CMS_VID = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tbDeviceId = New System.Windows.Forms.TextBox
        Me.CMS_DID = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tbSearchText = New System.Windows.Forms.TextBox
        Me.lblFilter = New System.Windows.Forms.Label
        Me.DGV = New System.Windows.Forms.DataGridView
        Me.DGV_CHK = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.DGV_IODD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_Path = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_VID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_DID = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.ChkSubdir = New System.Windows.Forms.CheckBox
        Me.cmdImport = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdSelectAll = New System.Windows.Forms.Button
        Me.lblRev = New System.Windows.Forms.Label
        Me.cbRev = New System.Windows.Forms.ComboBox
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdIOLDatabase = New System.Windows.Forms.Button
        Me.cbPath = New System.Windows.Forms.ComboBox
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdSearchFolder
        '
        Me.cmdSearchFolder.Location = New System.Drawing.Point(733, 17)
        Me.cmdSearchFolder.Name = "cmdSearchFolder"
        Me.cmdSearchFolder.Size = New System.Drawing.Size(31, 24)
        Me.cmdSearchFolder.TabIndex = 1
        Me.cmdSearchFolder.Text = "..."
        Me.cmdSearchFolder.UseVisualStyleBackColor = True
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(12, 21)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(29, 13)
        Me.lblPath.TabIndex = 2
        Me.lblPath.Text = "Path"
        '
        'lblVendorID
        '
        Me.lblVendorID.AutoSize = True
        Me.lblVendorID.Location = New System.Drawing.Point(66, 48)
        Me.lblVendorID.Name = "lblVendorID"
        Me.lblVendorID.Size = New System.Drawing.Size(55, 13)
        Me.lblVendorID.TabIndex = 1
        Me.lblVendorID.Text = "Vendor ID"
        '
        'lblDeviceId
        '
        Me.lblDeviceId.AutoSize = True
        Me.lblDeviceId.Location = New System.Drawing.Point(193, 48)
        Me.lblDeviceId.Name = "lblDeviceId"
        Me.lblDeviceId.Size = New System.Drawing.Size(55, 13)
        Me.lblDeviceId.TabIndex = 2
        Me.lblDeviceId.Text = "Device ID"
        '
        'lblSearchText
        '
        Me.lblSearchText.AutoSize = True
        Me.lblSearchText.Location = New System.Drawing.Point(441, 48)
        Me.lblSearchText.Name = "lblSearchText"
        Me.lblSearchText.Size = New System.Drawing.Size(65, 13)
        Me.lblSearchText.TabIndex = 3
        Me.lblSearchText.Text = "Search Text"
        '
        'tbVendorId
        '
        Me.tbVendorId.ContextMenuStrip = Me.CMS_VID
        Me.tbVendorId.Location = New System.Drawing.Point(137, 44)
        Me.tbVendorId.Name = "tbVendorId"
        Me.tbVendorId.Size = New System.Drawing.Size(50, 20)
        Me.tbVendorId.TabIndex = 4
        Me.tbVendorId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CMS_VID
        '
        Me.CMS_VID.Name = "CMS_VID"
        Me.CMS_VID.Size = New System.Drawing.Size(61, 4)
        '
        'tbDeviceId
        '
        Me.tbDeviceId.ContextMenuStrip = Me.CMS_DID
        Me.tbDeviceId.Location = New System.Drawing.Point(256, 44)
        Me.tbDeviceId.Name = "tbDeviceId"
        Me.tbDeviceId.Size = New System.Drawing.Size(65, 20)
        Me.tbDeviceId.TabIndex = 5
        Me.tbDeviceId.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CMS_DID
        '
        Me.CMS_DID.Name = "CMS_DID"
        Me.CMS_DID.Size = New System.Drawing.Size(61, 4)
        '
        'tbSearchText
        '
        Me.tbSearchText.Location = New System.Drawing.Point(545, 45)
        Me.tbSearchText.Name = "tbSearchText"
        Me.tbSearchText.Size = New System.Drawing.Size(162, 20)
        Me.tbSearchText.TabIndex = 6
        '
        'lblFilter
        '
        Me.lblFilter.AutoSize = True
        Me.lblFilter.Location = New System.Drawing.Point(12, 48)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(29, 13)
        Me.lblFilter.TabIndex = 7
        Me.lblFilter.Text = "Filter"
        '
        'DGV
        '
        Me.DGV.AllowUserToAddRows = False
        Me.DGV.AllowUserToDeleteRows = False
        Me.DGV.AllowUserToResizeRows = False
        Me.DGV.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or (System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right)), System.Windows.Forms.AnchorStyles)
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DGV.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DGV_CHK, Me.DGV_IODD, Me.DGV_Path, Me.DGV_VID, Me.DGV_DID})
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV.DefaultCellStyle = DataGridViewCellStyle6
        Me.DGV.Location = New System.Drawing.Point(15, 71)
        Me.DGV.MultiSelect = False
        Me.DGV.Name = "DGV"
        Me.DGV.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.None
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGV.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DGV.RowHeadersVisible = False
        Me.DGV.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DGV.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.DGV.ShowCellErrors = False
        Me.DGV.ShowRowErrors = False
        Me.DGV.Size = New System.Drawing.Size(826, 458)
        Me.DGV.TabIndex = 8
        '
        'DGV_CHK
        '
        Me.DGV_CHK.FillWeight = 25.0!
        Me.DGV_CHK.Frozen = True
        Me.DGV_CHK.HeaderText = ""
        Me.DGV_CHK.Name = "DGV_CHK"
        Me.DGV_CHK.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_CHK.Width = 25
        '
        'DGV_IODD
        '
        Me.DGV_IODD.HeaderText = "IODD"
        Me.DGV_IODD.MinimumWidth = 100
        Me.DGV_IODD.Name = "DGV_IODD"
        Me.DGV_IODD.ReadOnly = True
        Me.DGV_IODD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DGV_IODD.Width = 400
        '
        'DGV_Path
        '
        Me.DGV_Path.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DGV_Path.HeaderText = "Additional path"
        Me.DGV_Path.MinimumWidth = 25
        Me.DGV_Path.Name = "DGV_Path"
        '
        'DGV_VID
        '
        Me.DGV_VID.HeaderText = "Vendor ID"
        Me.DGV_VID.Name = "DGV_VID"
        Me.DGV_VID.ReadOnly = True
        Me.DGV_VID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_VID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGV_DID
        '
        Me.DGV_DID.HeaderText = "Device ID"
        Me.DGV_DID.Name = "DGV_DID"
        Me.DGV_DID.ReadOnly = True
        Me.DGV_DID.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGV_DID.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ChkSubdir
        '
        Me.ChkSubdir.AutoSize = True
        Me.ChkSubdir.Location = New System.Drawing.Point(713, 45)
        Me.ChkSubdir.Name = "ChkSubdir"
        Me.ChkSubdir.Size = New System.Drawing.Size(128, 17)
        Me.ChkSubdir.TabIndex = 9
        Me.ChkSubdir.Text = "include subdirectories"
        Me.ChkSubdir.UseVisualStyleBackColor = True
        '
        'cmdImport
        '
        Me.cmdImport.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdImport.Location = New System.Drawing.Point(749, 535)
        Me.cmdImport.Name = "cmdImport"
        Me.cmdImport.Size = New System.Drawing.Size(92, 24)
        Me.cmdImport.TabIndex = 10
        Me.cmdImport.Text = "Import"
        Me.cmdImport.UseVisualStyleBackColor = True
        '
        'cmdCancel
        '
        Me.cmdCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdCancel.Location = New System.Drawing.Point(651, 535)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(92, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "Cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'cmdSelectAll
        '
        Me.cmdSelectAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdSelectAll.Location = New System.Drawing.Point(15, 535)
        Me.cmdSelectAll.Name = "cmdSelectAll"
        Me.cmdSelectAll.Size = New System.Drawing.Size(92, 24)
        Me.cmdSelectAll.TabIndex = 12
        Me.cmdSelectAll.Text = "Select all"
        Me.cmdSelectAll.UseVisualStyleBackColor = True
        '
        'lblRev
        '
        Me.lblRev.AutoSize = True
        Me.lblRev.Location = New System.Drawing.Point(327, 48)
        Me.lblRev.Name = "lblRev"
        Me.lblRev.Size = New System.Drawing.Size(48, 13)
        Me.lblRev.TabIndex = 13
        Me.lblRev.Text = "Revision"
        '
        'cbRev
        '
        Me.cbRev.FormattingEnabled = True
        Me.cbRev.Items.AddRange(New Object() {"all", "1.1", "1.0"})
        Me.cbRev.Location = New System.Drawing.Point(397, 44)
        Me.cbRev.Name = "cbRev"
        Me.cbRev.Size = New System.Drawing.Size(38, 21)
        Me.cbRev.TabIndex = 14
        Me.cbRev.Text = "all"
        '
        'cmdIOLDatabase
        '
        Me.cmdIOLDatabase.Location = New System.Drawing.Point(770, 17)
        Me.cmdIOLDatabase.Name = "cmdIOLDatabase"
        Me.cmdIOLDatabase.Size = New System.Drawing.Size(71, 24)
        Me.cmdIOLDatabase.TabIndex = 15
        Me.cmdIOLDatabase.Text = "IODDFinder"
        Me.cmdIOLDatabase.UseVisualStyleBackColor = True
        '
        'cbPath
        '
        Me.cbPath.FormattingEnabled = True
        Me.cbPath.Location = New System.Drawing.Point(69, 18)
        Me.cbPath.Name = "cbPath"
        Me.cbPath.Size = New System.Drawing.Size(658, 21)
        Me.cbPath.TabIndex = 16
        '
        'frmImportIODD
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(854, 571)
        Me.Controls.Add(Me.cbPath)
        Me.Controls.Add(Me.cmdIOLDatabase)
        Me.Controls.Add(Me.cmdSelectAll)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cbRev)
        Me.Controls.Add(Me.lblRev)
        Me.Controls.Add(Me.DGV)
        Me.Controls.Add(Me.lblFilter)
        Me.Controls.Add(Me.cmdImport)
        Me.Controls.Add(Me.lblVendorID)
        Me.Controls.Add(Me.tbVendorId)
        Me.Controls.Add(Me.ChkSubdir)
        Me.Controls.Add(Me.tbDeviceId)
        Me.Controls.Add(Me.lblPath)
        Me.Controls.Add(Me.tbSearchText)
        Me.Controls.Add(Me.lblDeviceId)
        Me.Controls.Add(Me.cmdSearchFolder)
        Me.Controls.Add(Me.lblSearchText)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmImportIODD"
        Me.Text = "Import IODD"
        CType(Me.DGV, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdSearchFolder As System.Windows.Forms.Button
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents tbSearchText As System.Windows.Forms.TextBox
    Friend WithEvents tbDeviceId As System.Windows.Forms.TextBox
    Friend WithEvents tbVendorId As System.Windows.Forms.TextBox
    Friend WithEvents lblSearchText As System.Windows.Forms.Label
    Friend WithEvents lblDeviceId As System.Windows.Forms.Label
    Friend WithEvents lblVendorID As System.Windows.Forms.Label
    Friend WithEvents lblFilter As System.Windows.Forms.Label
    Friend WithEvents DGV As System.Windows.Forms.DataGridView
    Friend WithEvents ChkSubdir As System.Windows.Forms.CheckBox
    Friend WithEvents cmdImport As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents cmdSelectAll As System.Windows.Forms.Button
    Friend WithEvents DGV_CHK As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DGV_IODD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_Path As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_VID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGV_DID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblRev As System.Windows.Forms.Label
    Friend WithEvents cbRev As System.Windows.Forms.ComboBox
    Friend WithEvents CMS_VID As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CMS_DID As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents cmdIOLDatabase As System.Windows.Forms.Button
    Friend WithEvents cbPath As System.Windows.Forms.ComboBox
End Class
