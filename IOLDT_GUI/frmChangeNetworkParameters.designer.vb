<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmChangeNetworkParameters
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmChangeNetworkParameters))
        Me.lblIP = New System.Windows.Forms.Label()
        Me.lblMAC = New System.Windows.Forms.Label()
        Me.lblStationName = New System.Windows.Forms.Label()
        Me.cmdChange = New System.Windows.Forms.Button()
        Me.tbMAC = New System.Windows.Forms.TextBox()
        Me.tbIP = New System.Windows.Forms.TextBox()
        Me.tbStationName = New System.Windows.Forms.TextBox()
        Me.lblMask = New System.Windows.Forms.Label()
        Me.tbSubnetMask = New System.Windows.Forms.TextBox()
        Me.lblDeviceName = New System.Windows.Forms.Label()
        Me.tbMasterType = New System.Windows.Forms.TextBox()
        Me.cmdCancel = New System.Windows.Forms.Button()
        Me.TimerTimeout = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lblIP
        '
        Me.lblIP.AutoSize = True
        Me.lblIP.Location = New System.Drawing.Point(12, 69)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(57, 13)
        Me.lblIP.TabIndex = 0
        Me.lblIP.Text = "IP address"
        '
        'lblMAC
        '
        Me.lblMAC.AutoSize = True
        Me.lblMAC.Location = New System.Drawing.Point(12, 41)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(70, 13)
        Me.lblMAC.TabIndex = 1
        Me.lblMAC.Text = "MAC address"
        '
        'lblStationName
        '
        Me.lblStationName.AutoSize = True
        Me.lblStationName.Location = New System.Drawing.Point(12, 95)
        Me.lblStationName.Name = "lblStationName"
        Me.lblStationName.Size = New System.Drawing.Size(67, 13)
        Me.lblStationName.TabIndex = 2
        Me.lblStationName.Text = "station name"
        '
        'cmdChange
        '
        Me.cmdChange.Location = New System.Drawing.Point(454, 118)
        Me.cmdChange.Name = "cmdChange"
        Me.cmdChange.Size = New System.Drawing.Size(80, 24)
        Me.cmdChange.TabIndex = 3
        Me.cmdChange.Text = "ok"
        Me.cmdChange.UseVisualStyleBackColor = True
        '
        'tbMAC
        '
        Me.tbMAC.Location = New System.Drawing.Point(119, 38)
        Me.tbMAC.Name = "tbMAC"
        Me.tbMAC.ReadOnly = True
        Me.tbMAC.Size = New System.Drawing.Size(153, 20)
        Me.tbMAC.TabIndex = 4
        '
        'tbIP
        '
        Me.tbIP.Location = New System.Drawing.Point(119, 64)
        Me.tbIP.Name = "tbIP"
        Me.tbIP.Size = New System.Drawing.Size(153, 20)
        Me.tbIP.TabIndex = 5
        '
        'tbStationName
        '
        Me.tbStationName.Location = New System.Drawing.Point(119, 90)
        Me.tbStationName.Name = "tbStationName"
        Me.tbStationName.Size = New System.Drawing.Size(415, 20)
        Me.tbStationName.TabIndex = 6
        '
        'lblMask
        '
        Me.lblMask.AutoSize = True
        Me.lblMask.Location = New System.Drawing.Point(294, 69)
        Me.lblMask.Name = "lblMask"
        Me.lblMask.Size = New System.Drawing.Size(67, 13)
        Me.lblMask.TabIndex = 7
        Me.lblMask.Text = "subnet mask"
        '
        'tbSubnetMask
        '
        Me.tbSubnetMask.Location = New System.Drawing.Point(381, 64)
        Me.tbSubnetMask.Name = "tbSubnetMask"
        Me.tbSubnetMask.Size = New System.Drawing.Size(153, 20)
        Me.tbSubnetMask.TabIndex = 8
        '
        'lblDeviceName
        '
        Me.lblDeviceName.AutoSize = True
        Me.lblDeviceName.Location = New System.Drawing.Point(13, 15)
        Me.lblDeviceName.Name = "lblDeviceName"
        Me.lblDeviceName.Size = New System.Drawing.Size(61, 13)
        Me.lblDeviceName.TabIndex = 9
        Me.lblDeviceName.Text = "master type"
        '
        'tbMasterType
        '
        Me.tbMasterType.Location = New System.Drawing.Point(119, 12)
        Me.tbMasterType.Name = "tbMasterType"
        Me.tbMasterType.ReadOnly = True
        Me.tbMasterType.Size = New System.Drawing.Size(415, 20)
        Me.tbMasterType.TabIndex = 10
        '
        'cmdCancel
        '
        Me.cmdCancel.Location = New System.Drawing.Point(368, 118)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.Size = New System.Drawing.Size(80, 24)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "cancel"
        Me.cmdCancel.UseVisualStyleBackColor = True
        '
        'TimerTimeout
        '
        Me.TimerTimeout.Interval = 1000
        '
        'frmChangeNetworkParameters
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(541, 152)
        Me.ControlBox = False
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.tbMasterType)
        Me.Controls.Add(Me.lblDeviceName)
        Me.Controls.Add(Me.tbSubnetMask)
        Me.Controls.Add(Me.lblMask)
        Me.Controls.Add(Me.tbStationName)
        Me.Controls.Add(Me.tbIP)
        Me.Controls.Add(Me.tbMAC)
        Me.Controls.Add(Me.cmdChange)
        Me.Controls.Add(Me.lblStationName)
        Me.Controls.Add(Me.lblMAC)
        Me.Controls.Add(Me.lblIP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmChangeNetworkParameters"
        Me.Text = "Change Network Parameters"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblMAC As System.Windows.Forms.Label
    Friend WithEvents lblStationName As System.Windows.Forms.Label
    Friend WithEvents cmdChange As System.Windows.Forms.Button
    Friend WithEvents tbMAC As System.Windows.Forms.TextBox
    Friend WithEvents tbIP As System.Windows.Forms.TextBox
    Friend WithEvents tbStationName As System.Windows.Forms.TextBox
    Friend WithEvents lblMask As System.Windows.Forms.Label
    Friend WithEvents tbSubnetMask As System.Windows.Forms.TextBox
    Friend WithEvents lblDeviceName As System.Windows.Forms.Label
    Friend WithEvents tbMasterType As System.Windows.Forms.TextBox
    Friend WithEvents cmdCancel As System.Windows.Forms.Button
    Friend WithEvents TimerTimeout As System.Windows.Forms.Timer
End Class
