<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucDevice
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
        Me.TC = New System.Windows.Forms.TabControl
        Me.TPCommon = New System.Windows.Forms.TabPage
        Me.UcCommon1 = New IOLDT_GUI.ucCommon
        Me.TPProcessData = New System.Windows.Forms.TabPage
        Me.ucST_PD = New IOLDT_GUI.ucStructuredTable
        Me.TPIdentification = New System.Windows.Forms.TabPage
        Me.ucST_Ident = New IOLDT_GUI.ucStructuredTable
        Me.TPObservation = New System.Windows.Forms.TabPage
        Me.ucST_Obs = New IOLDT_GUI.ucStructuredTable
        Me.TPParameter = New System.Windows.Forms.TabPage
        Me.ucST_Par = New IOLDT_GUI.ucStructuredTable
        Me.TPDiagnosis = New System.Windows.Forms.TabPage
        Me.ucST_Diag = New IOLDT_GUI.ucStructuredTable
        Me.TPDeviceGUI = New System.Windows.Forms.TabPage
        Me.TPGeneric = New System.Windows.Forms.TabPage
        Me.UcGeneric1 = New IOLDT_GUI.ucGeneric
        Me.TPIODD = New System.Windows.Forms.TabPage
        Me.UcIODD1 = New IOLDT_GUI.ucIODD
        Me.TimerEvents = New System.Windows.Forms.Timer(Me.components)
        Me.TC.SuspendLayout()
        Me.TPCommon.SuspendLayout()
        Me.TPProcessData.SuspendLayout()
        Me.TPIdentification.SuspendLayout()
        Me.TPObservation.SuspendLayout()
        Me.TPParameter.SuspendLayout()
        Me.TPDiagnosis.SuspendLayout()
        Me.TPGeneric.SuspendLayout()
        Me.TPIODD.SuspendLayout()
        Me.SuspendLayout()
        '
        'TC
        '
        Me.TC.Controls.Add(Me.TPCommon)
        Me.TC.Controls.Add(Me.TPProcessData)
        Me.TC.Controls.Add(Me.TPIdentification)
        Me.TC.Controls.Add(Me.TPObservation)
        Me.TC.Controls.Add(Me.TPParameter)
        Me.TC.Controls.Add(Me.TPDiagnosis)
        Me.TC.Controls.Add(Me.TPDeviceGUI)
        Me.TC.Controls.Add(Me.TPGeneric)
        Me.TC.Controls.Add(Me.TPIODD)
        Me.TC.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TC.Location = New System.Drawing.Point(0, 0)
        Me.TC.Name = "TC"
        Me.TC.SelectedIndex = 0
        Me.TC.Size = New System.Drawing.Size(944, 616)
        Me.TC.TabIndex = 0
        '
        'TPCommon
        '
        Me.TPCommon.Controls.Add(Me.UcCommon1)
        Me.TPCommon.Location = New System.Drawing.Point(4, 22)
        Me.TPCommon.Name = "TPCommon"
        Me.TPCommon.Padding = New System.Windows.Forms.Padding(3)
        Me.TPCommon.Size = New System.Drawing.Size(936, 590)
        Me.TPCommon.TabIndex = 0
        Me.TPCommon.Text = "Common"
        Me.TPCommon.UseVisualStyleBackColor = True
        '
        'UcCommon1
        '
        Me.UcCommon1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcCommon1.Location = New System.Drawing.Point(3, 3)
        Me.UcCommon1.Name = "UcCommon1"
        Me.UcCommon1.Size = New System.Drawing.Size(930, 584)
        Me.UcCommon1.TabIndex = 0
        '
        'TPProcessData
        '
        Me.TPProcessData.Controls.Add(Me.ucST_PD)
        Me.TPProcessData.Location = New System.Drawing.Point(4, 22)
        Me.TPProcessData.Name = "TPProcessData"
        Me.TPProcessData.Padding = New System.Windows.Forms.Padding(3)
        Me.TPProcessData.Size = New System.Drawing.Size(936, 590)
        Me.TPProcessData.TabIndex = 1
        Me.TPProcessData.Text = "Process Data"
        Me.TPProcessData.UseVisualStyleBackColor = True
        '
        'ucST_PD
        '
        Me.ucST_PD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucST_PD.Location = New System.Drawing.Point(3, 3)
        Me.ucST_PD.Name = "ucST_PD"
        Me.ucST_PD.Size = New System.Drawing.Size(930, 584)
        Me.ucST_PD.TabIndex = 0
        '
        'TPIdentification
        '
        Me.TPIdentification.Controls.Add(Me.ucST_Ident)
        Me.TPIdentification.Location = New System.Drawing.Point(4, 22)
        Me.TPIdentification.Name = "TPIdentification"
        Me.TPIdentification.Size = New System.Drawing.Size(936, 590)
        Me.TPIdentification.TabIndex = 2
        Me.TPIdentification.Text = "Identification"
        Me.TPIdentification.UseVisualStyleBackColor = True
        '
        'ucST_Ident
        '
        Me.ucST_Ident.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucST_Ident.Location = New System.Drawing.Point(0, 0)
        Me.ucST_Ident.Name = "ucST_Ident"
        Me.ucST_Ident.Size = New System.Drawing.Size(936, 590)
        Me.ucST_Ident.TabIndex = 0
        '
        'TPObservation
        '
        Me.TPObservation.Controls.Add(Me.ucST_Obs)
        Me.TPObservation.Location = New System.Drawing.Point(4, 22)
        Me.TPObservation.Name = "TPObservation"
        Me.TPObservation.Size = New System.Drawing.Size(936, 590)
        Me.TPObservation.TabIndex = 3
        Me.TPObservation.Text = "Observation"
        Me.TPObservation.UseVisualStyleBackColor = True
        '
        'ucST_Obs
        '
        Me.ucST_Obs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucST_Obs.Location = New System.Drawing.Point(0, 0)
        Me.ucST_Obs.Name = "ucST_Obs"
        Me.ucST_Obs.Size = New System.Drawing.Size(936, 590)
        Me.ucST_Obs.TabIndex = 0
        '
        'TPParameter
        '
        Me.TPParameter.Controls.Add(Me.ucST_Par)
        Me.TPParameter.Location = New System.Drawing.Point(4, 22)
        Me.TPParameter.Name = "TPParameter"
        Me.TPParameter.Size = New System.Drawing.Size(936, 590)
        Me.TPParameter.TabIndex = 4
        Me.TPParameter.Text = "Parameter"
        Me.TPParameter.UseVisualStyleBackColor = True
        '
        'ucST_Par
        '
        Me.ucST_Par.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucST_Par.Location = New System.Drawing.Point(0, 0)
        Me.ucST_Par.Name = "ucST_Par"
        Me.ucST_Par.Size = New System.Drawing.Size(936, 590)
        Me.ucST_Par.TabIndex = 0
        '
        'TPDiagnosis
        '
        Me.TPDiagnosis.Controls.Add(Me.ucST_Diag)
        Me.TPDiagnosis.Location = New System.Drawing.Point(4, 22)
        Me.TPDiagnosis.Name = "TPDiagnosis"
        Me.TPDiagnosis.Size = New System.Drawing.Size(936, 590)
        Me.TPDiagnosis.TabIndex = 5
        Me.TPDiagnosis.Text = "Diagnosis"
        Me.TPDiagnosis.UseVisualStyleBackColor = True
        '
        'ucST_Diag
        '
        Me.ucST_Diag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ucST_Diag.Location = New System.Drawing.Point(0, 0)
        Me.ucST_Diag.Name = "ucST_Diag"
        Me.ucST_Diag.Size = New System.Drawing.Size(936, 590)
        Me.ucST_Diag.TabIndex = 0
        '
        'TPDeviceGUI
        '
        Me.TPDeviceGUI.Location = New System.Drawing.Point(4, 22)
        Me.TPDeviceGUI.Name = "TPDeviceGUI"
        Me.TPDeviceGUI.Size = New System.Drawing.Size(936, 590)
        Me.TPDeviceGUI.TabIndex = 7
        Me.TPDeviceGUI.Text = "Device GUI"
        Me.TPDeviceGUI.UseVisualStyleBackColor = True
        '
        'TPGeneric
        '
        Me.TPGeneric.Controls.Add(Me.UcGeneric1)
        Me.TPGeneric.Location = New System.Drawing.Point(4, 22)
        Me.TPGeneric.Name = "TPGeneric"
        Me.TPGeneric.Size = New System.Drawing.Size(936, 590)
        Me.TPGeneric.TabIndex = 6
        Me.TPGeneric.Text = "Generic"
        Me.TPGeneric.UseVisualStyleBackColor = True
        '
        'UcGeneric1
        '
        Me.UcGeneric1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcGeneric1.Location = New System.Drawing.Point(0, 0)
        Me.UcGeneric1.Name = "UcGeneric1"
        Me.UcGeneric1.Size = New System.Drawing.Size(936, 590)
        Me.UcGeneric1.TabIndex = 0
        '
        'TPIODD
        '
        Me.TPIODD.Controls.Add(Me.UcIODD1)
        Me.TPIODD.Location = New System.Drawing.Point(4, 22)
        Me.TPIODD.Name = "TPIODD"
        Me.TPIODD.Size = New System.Drawing.Size(936, 590)
        Me.TPIODD.TabIndex = 8
        Me.TPIODD.Text = "IODD"
        Me.TPIODD.UseVisualStyleBackColor = True
        '
        'UcIODD1
        '
        Me.UcIODD1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcIODD1.Location = New System.Drawing.Point(0, 0)
        Me.UcIODD1.Name = "UcIODD1"
        Me.UcIODD1.Size = New System.Drawing.Size(936, 590)
        Me.UcIODD1.TabIndex = 0
        '
        'TimerEvents
        '
        Me.TimerEvents.Interval = 200
        '
        'ucDevice
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.TC)
        Me.Name = "ucDevice"
        Me.Size = New System.Drawing.Size(944, 616)
        Me.TC.ResumeLayout(False)
        Me.TPCommon.ResumeLayout(False)
        Me.TPProcessData.ResumeLayout(False)
        Me.TPIdentification.ResumeLayout(False)
        Me.TPObservation.ResumeLayout(False)
        Me.TPParameter.ResumeLayout(False)
        Me.TPDiagnosis.ResumeLayout(False)
        Me.TPGeneric.ResumeLayout(False)
        Me.TPIODD.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TC As System.Windows.Forms.TabControl
    Friend WithEvents TPCommon As System.Windows.Forms.TabPage
    Friend WithEvents TPProcessData As System.Windows.Forms.TabPage
    Friend WithEvents TPIdentification As System.Windows.Forms.TabPage
    Friend WithEvents TPObservation As System.Windows.Forms.TabPage
    Friend WithEvents TPParameter As System.Windows.Forms.TabPage
    Friend WithEvents TPDiagnosis As System.Windows.Forms.TabPage
    Friend WithEvents TPGeneric As System.Windows.Forms.TabPage
    Friend WithEvents UcGeneric1 As IOLDT_GUI.ucGeneric
    Friend WithEvents UcCommon1 As IOLDT_GUI.ucCommon
    Friend WithEvents ucST_PD As IOLDT_GUI.ucStructuredTable
    Friend WithEvents ucST_Ident As IOLDT_GUI.ucStructuredTable
    Friend WithEvents ucST_Obs As IOLDT_GUI.ucStructuredTable
    Friend WithEvents ucST_Par As IOLDT_GUI.ucStructuredTable
    Friend WithEvents ucST_Diag As IOLDT_GUI.ucStructuredTable
    Friend WithEvents TPDeviceGUI As System.Windows.Forms.TabPage
    Friend WithEvents TimerEvents As System.Windows.Forms.Timer
    Friend WithEvents TPIODD As System.Windows.Forms.TabPage
    Friend WithEvents UcIODD1 As IOLDT_GUI.ucIODD

End Class
