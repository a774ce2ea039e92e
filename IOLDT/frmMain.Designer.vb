<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ModalWatch = New System.Windows.Forms.Timer(Me.components)
        Me.MS = New System.Windows.Forms.MenuStrip()
        Me.cbUserRole = New System.Windows.Forms.ToolStripComboBox()
        Me.cbLanguage = New System.Windows.Forms.ToolStripComboBox()
        Me.SplitMain = New System.Windows.Forms.SplitContainer()
        Me.SplitLeft = New System.Windows.Forms.SplitContainer()
        Me.UcCatalog1 = New IOLDT_GUI.ucCatalog()
        Me.UcTopology1 = New IOLDT_GUI.ucTopology()
        Me.TC = New System.Windows.Forms.TabControl()
        Me.TPMaster = New System.Windows.Forms.TabPage()
        Me.TPDevice = New System.Windows.Forms.TabPage()
        Me.SplitMain.Panel1.SuspendLayout()
        Me.SplitMain.Panel2.SuspendLayout()
        Me.SplitMain.SuspendLayout()
        Me.SplitLeft.Panel1.SuspendLayout()
        Me.SplitLeft.Panel2.SuspendLayout()
        Me.SplitLeft.SuspendLayout()
        Me.TC.SuspendLayout()
        Me.SuspendLayout()
        '
        'SplitMain
        '
        Me.SplitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitMain.Location = New System.Drawing.Point(0, 0)
        Me.SplitMain.Name = "SplitMain"
        Me.SplitMain.Panel1.Controls.Add(Me.SplitLeft)
        Me.SplitMain.Panel2.Controls.Add(Me.TC)
        Me.SplitMain.Size = New System.Drawing.Size(1280, 800)
        Me.SplitMain.SplitterDistance = 340
        Me.SplitMain.TabIndex = 0
        '
        'SplitLeft
        '
        Me.SplitLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitLeft.Location = New System.Drawing.Point(0, 0)
        Me.SplitLeft.Name = "SplitLeft"
        Me.SplitLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.SplitLeft.Panel1.Controls.Add(Me.UcCatalog1)
        Me.SplitLeft.Panel2.Controls.Add(Me.UcTopology1)
        Me.SplitLeft.Size = New System.Drawing.Size(340, 800)
        Me.SplitLeft.SplitterDistance = 440
        Me.SplitLeft.TabIndex = 0
        '
        'UcCatalog1
        '
        Me.UcCatalog1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcCatalog1.Name = "UcCatalog1"
        Me.UcCatalog1.TabIndex = 0
        '
        'UcTopology1
        '
        Me.UcTopology1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcTopology1.Name = "UcTopology1"
        Me.UcTopology1.TabIndex = 0
        '
        'TC
        '
        Me.TC.Controls.Add(Me.TPMaster)
        Me.TC.Controls.Add(Me.TPDevice)
        Me.TC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC.Name = "TC"
        Me.TC.SelectedIndex = 0
        Me.TC.TabIndex = 0
        '
        'TPMaster
        '
        Me.TPMaster.Name = "TPMaster"
        Me.TPMaster.Text = "Master"
        Me.TPMaster.UseVisualStyleBackColor = True
        '
        'TPDevice
        '
        Me.TPDevice.Name = "TPDevice"
        Me.TPDevice.Text = ""
        Me.TPDevice.UseVisualStyleBackColor = True
        '
        'ModalWatch
        '
        Me.ModalWatch.Interval = 200
        '
        'MS: user role and language
        '
        Me.MS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cbUserRole, Me.cbLanguage})
        Me.MS.Name = "MS"
        Me.cbUserRole.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbUserRole.Name = "cbUserRole"
        Me.cbLanguage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbLanguage.Name = "cbLanguage"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1280, 800)
        Me.Controls.Add(Me.SplitMain)
        Me.Controls.Add(Me.MS)
        Me.MainMenuStrip = Me.MS
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "IOLDT"
        Me.SplitMain.Panel1.ResumeLayout(False)
        Me.SplitMain.Panel2.ResumeLayout(False)
        Me.SplitMain.ResumeLayout(False)
        Me.SplitLeft.Panel1.ResumeLayout(False)
        Me.SplitLeft.Panel2.ResumeLayout(False)
        Me.SplitLeft.ResumeLayout(False)
        Me.TC.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents SplitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents SplitLeft As System.Windows.Forms.SplitContainer
    Friend WithEvents UcCatalog1 As IOLDT_GUI.ucCatalog
    Friend WithEvents UcTopology1 As IOLDT_GUI.ucTopology
    Friend WithEvents TC As System.Windows.Forms.TabControl
    Friend WithEvents TPMaster As System.Windows.Forms.TabPage
    Friend WithEvents TPDevice As System.Windows.Forms.TabPage
    Friend WithEvents ModalWatch As System.Windows.Forms.Timer
    Friend WithEvents MS As System.Windows.Forms.MenuStrip
    Friend WithEvents cbUserRole As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents cbLanguage As System.Windows.Forms.ToolStripComboBox
End Class
