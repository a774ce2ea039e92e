<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucGeneric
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
        Me.GBDPP1 = New System.Windows.Forms.GroupBox
        Me.lbl6B = New System.Windows.Forms.Label
        Me.lbl5B = New System.Windows.Forms.Label
        Me.lbl2ms = New System.Windows.Forms.Label
        Me.lbl1ms = New System.Windows.Forms.Label
        Me.cbISDU = New System.Windows.Forms.CheckBox
        Me.cbSIO = New System.Windows.Forms.CheckBox
        Me.tb8 = New System.Windows.Forms.TextBox
        Me.tb7 = New System.Windows.Forms.TextBox
        Me.tb6 = New System.Windows.Forms.TextBox
        Me.tb5 = New System.Windows.Forms.TextBox
        Me.tb4 = New System.Windows.Forms.TextBox
        Me.tb3 = New System.Windows.Forms.TextBox
        Me.tb2 = New System.Windows.Forms.TextBox
        Me.tb1 = New System.Windows.Forms.TextBox
        Me.tbBytes = New System.Windows.Forms.TextBox
        Me.lbl9 = New System.Windows.Forms.Label
        Me.lbl7 = New System.Windows.Forms.Label
        Me.lbl6 = New System.Windows.Forms.Label
        Me.lbl5 = New System.Windows.Forms.Label
        Me.lblBytes = New System.Windows.Forms.Label
        Me.lbl4 = New System.Windows.Forms.Label
        Me.lbl3 = New System.Windows.Forms.Label
        Me.lbl2 = New System.Windows.Forms.Label
        Me.lbl1 = New System.Windows.Forms.Label
        Me.GBPD = New System.Windows.Forms.GroupBox
        Me.cmdWritePDOut = New System.Windows.Forms.Button
        Me.lblWritePDOut = New System.Windows.Forms.Label
        Me.tbWritePDOut = New System.Windows.Forms.TextBox
        Me.tbPDOut = New System.Windows.Forms.TextBox
        Me.tbPDIn = New System.Windows.Forms.TextBox
        Me.lblPDOut = New System.Windows.Forms.Label
        Me.lblPDIn = New System.Windows.Forms.Label
        Me.GBParameter = New System.Windows.Forms.GroupBox
        Me.chkChr = New System.Windows.Forms.RadioButton
        Me.chkDec = New System.Windows.Forms.RadioButton
        Me.chkHex = New System.Windows.Forms.RadioButton
        Me.tbWriteIndex = New System.Windows.Forms.TextBox
        Me.CMSWriteIndex = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tbReadIndex = New System.Windows.Forms.TextBox
        Me.CMSReadIndex = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdWrite = New System.Windows.Forms.Button
        Me.tbWriteData = New System.Windows.Forms.TextBox
        Me.tbWriteSubindex = New System.Windows.Forms.TextBox
        Me.cmdRead = New System.Windows.Forms.Button
        Me.tbReadData = New System.Windows.Forms.TextBox
        Me.lblData = New System.Windows.Forms.Label
        Me.tbReadSubindex = New System.Windows.Forms.TextBox
        Me.lblIndex = New System.Windows.Forms.Label
        Me.lblSubindex = New System.Windows.Forms.Label
        Me.GBMessages = New System.Windows.Forms.GroupBox
        Me.tbMessages = New System.Windows.Forms.TextBox
        Me.CMSMessageBox = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CMSMessageBox_Clear = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerProcessData = New System.Windows.Forms.Timer(Me.components)
        Me.TT_Messagebox = New System.Windows.Forms.ToolTip(Me.components)
        Me.GBDPP1.SuspendLayout()
        Me.GBPD.SuspendLayout()
        Me.GBParameter.SuspendLayout()
        Me.GBMessages.SuspendLayout()
        Me.CMSMessageBox.SuspendLayout()
        Me.SuspendLayout()
        '
        'GBDPP1
        '
        Me.GBDPP1.Controls.Add(Me.lbl6B)
        Me.GBDPP1.Controls.Add(Me.lbl5B)
        Me.GBDPP1.Controls.Add(Me.lbl2ms)
        Me.GBDPP1.Controls.Add(Me.lbl1ms)
        Me.GBDPP1.Controls.Add(Me.cbISDU)
        Me.GBDPP1.Controls.Add(Me.cbSIO)
        Me.GBDPP1.Controls.Add(Me.tb8)
        Me.GBDPP1.Controls.Add(Me.tb7)
        Me.GBDPP1.Controls.Add(Me.tb6)
        Me.GBDPP1.Controls.Add(Me.tb5)
        Me.GBDPP1.Controls.Add(Me.tb4)
        Me.GBDPP1.Controls.Add(Me.tb3)
        Me.GBDPP1.Controls.Add(Me.tb2)
        Me.GBDPP1.Controls.Add(Me.tb1)
        Me.GBDPP1.Controls.Add(Me.tbBytes)
        Me.GBDPP1.Controls.Add(Me.lbl9)
        Me.GBDPP1.Controls.Add(Me.lbl7)
        Me.GBDPP1.Controls.Add(Me.lbl6)
        Me.GBDPP1.Controls.Add(Me.lbl5)
        Me.GBDPP1.Controls.Add(Me.lblBytes)
        Me.GBDPP1.Controls.Add(Me.lbl4)
        Me.GBDPP1.Controls.Add(Me.lbl3)
        Me.GBDPP1.Controls.Add(Me.lbl2)
        Me.GBDPP1.Controls.Add(Me.lbl1)
        Me.GBDPP1.Location = New System.Drawing.Point(3, 3)
        Me.GBDPP1.Name = "GBDPP1"
        Me.GBDPP1.Size = New System.Drawing.Size(920, 130)
        Me.GBDPP1.TabIndex = 0
        Me.GBDPP1.TabStop = False
        Me.GBDPP1.Text = "Direct Parameter Page 1"
        '
        'lbl6B
        '
        Me.lbl6B.AutoSize = True
        Me.lbl6B.Location = New System.Drawing.Point(537, 76)
        Me.lbl6B.Name = "lbl6B"
        Me.lbl6B.Size = New System.Drawing.Size(24, 13)
        Me.lbl6B.TabIndex = 25
        Me.lbl6B.Text = "Bits"
        '
        'lbl5B
        '
        Me.lbl5B.AutoSize = True
        Me.lbl5B.Location = New System.Drawing.Point(537, 50)
        Me.lbl5B.Name = "lbl5B"
        Me.lbl5B.Size = New System.Drawing.Size(24, 13)
        Me.lbl5B.TabIndex = 24
        Me.lbl5B.Text = "Bits"
        '
        'lbl2ms
        '
        Me.lbl2ms.AutoSize = True
        Me.lbl2ms.Location = New System.Drawing.Point(867, 50)
        Me.lbl2ms.Name = "lbl2ms"
        Me.lbl2ms.Size = New System.Drawing.Size(18, 13)
        Me.lbl2ms.TabIndex = 23
        Me.lbl2ms.Text = "µs"
        '
        'lbl1ms
        '
        Me.lbl1ms.AutoSize = True
        Me.lbl1ms.Location = New System.Drawing.Point(867, 76)
        Me.lbl1ms.Name = "lbl1ms"
        Me.lbl1ms.Size = New System.Drawing.Size(18, 13)
        Me.lbl1ms.TabIndex = 22
        Me.lbl1ms.Text = "µs"
        '
        'cbISDU
        '
        Me.cbISDU.AutoSize = True
        Me.cbISDU.Location = New System.Drawing.Point(788, 102)
        Me.cbISDU.Name = "cbISDU"
        Me.cbISDU.Size = New System.Drawing.Size(52, 17)
        Me.cbISDU.TabIndex = 21
        Me.cbISDU.Text = "ISDU"
        Me.cbISDU.UseVisualStyleBackColor = True
        '
        'cbSIO
        '
        Me.cbSIO.AutoSize = True
        Me.cbSIO.Location = New System.Drawing.Point(621, 102)
        Me.cbSIO.Name = "cbSIO"
        Me.cbSIO.Size = New System.Drawing.Size(74, 17)
        Me.cbSIO.TabIndex = 20
        Me.cbSIO.Text = "SIO Mode"
        Me.cbSIO.UseVisualStyleBackColor = True
        '
        'tb8
        '
        Me.tb8.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb8.Location = New System.Drawing.Point(168, 46)
        Me.tb8.Name = "tb8"
        Me.tb8.ReadOnly = True
        Me.tb8.Size = New System.Drawing.Size(68, 21)
        Me.tb8.TabIndex = 17
        Me.tb8.TabStop = False
        Me.tb8.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb7
        '
        Me.tb7.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb7.Location = New System.Drawing.Point(168, 73)
        Me.tb7.Name = "tb7"
        Me.tb7.ReadOnly = True
        Me.tb7.Size = New System.Drawing.Size(68, 21)
        Me.tb7.TabIndex = 16
        Me.tb7.TabStop = False
        Me.tb7.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb6
        '
        Me.tb6.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb6.Location = New System.Drawing.Point(463, 73)
        Me.tb6.Name = "tb6"
        Me.tb6.ReadOnly = True
        Me.tb6.Size = New System.Drawing.Size(68, 21)
        Me.tb6.TabIndex = 15
        Me.tb6.TabStop = False
        Me.tb6.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb5
        '
        Me.tb5.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb5.Location = New System.Drawing.Point(463, 46)
        Me.tb5.Name = "tb5"
        Me.tb5.ReadOnly = True
        Me.tb5.Size = New System.Drawing.Size(68, 21)
        Me.tb5.TabIndex = 14
        Me.tb5.TabStop = False
        Me.tb5.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb4
        '
        Me.tb4.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb4.Location = New System.Drawing.Point(168, 100)
        Me.tb4.Name = "tb4"
        Me.tb4.ReadOnly = True
        Me.tb4.Size = New System.Drawing.Size(68, 21)
        Me.tb4.TabIndex = 13
        Me.tb4.TabStop = False
        Me.tb4.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb3
        '
        Me.tb3.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb3.Location = New System.Drawing.Point(463, 101)
        Me.tb3.Name = "tb3"
        Me.tb3.ReadOnly = True
        Me.tb3.Size = New System.Drawing.Size(68, 21)
        Me.tb3.TabIndex = 12
        Me.tb3.TabStop = False
        Me.tb3.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb2
        '
        Me.tb2.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb2.Location = New System.Drawing.Point(788, 46)
        Me.tb2.Name = "tb2"
        Me.tb2.ReadOnly = True
        Me.tb2.Size = New System.Drawing.Size(68, 21)
        Me.tb2.TabIndex = 11
        Me.tb2.TabStop = False
        Me.tb2.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tb1
        '
        Me.tb1.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb1.Location = New System.Drawing.Point(788, 73)
        Me.tb1.Name = "tb1"
        Me.tb1.ReadOnly = True
        Me.tb1.Size = New System.Drawing.Size(68, 21)
        Me.tb1.TabIndex = 10
        Me.tb1.TabStop = False
        Me.tb1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'tbBytes
        '
        Me.tbBytes.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbBytes.Location = New System.Drawing.Point(168, 19)
        Me.tbBytes.Name = "tbBytes"
        Me.tbBytes.ReadOnly = True
        Me.tbBytes.Size = New System.Drawing.Size(746, 21)
        Me.tbBytes.TabIndex = 9
        Me.tbBytes.TabStop = False
        '
        'lbl9
        '
        Me.lbl9.AutoSize = True
        Me.lbl9.Location = New System.Drawing.Point(17, 50)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(106, 13)
        Me.lbl9.TabIndex = 8
        Me.lbl9.Text = "Device ID [9, 10, 11]"
        '
        'lbl7
        '
        Me.lbl7.AutoSize = True
        Me.lbl7.Location = New System.Drawing.Point(17, 76)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(82, 13)
        Me.lbl7.TabIndex = 7
        Me.lbl7.Text = "Vendor ID [7, 8]"
        '
        'lbl6
        '
        Me.lbl6.AutoSize = True
        Me.lbl6.Location = New System.Drawing.Point(251, 76)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(157, 13)
        Me.lbl6.TabIndex = 6
        Me.lbl6.Text = "Process Data Output Length [6]"
        '
        'lbl5
        '
        Me.lbl5.AutoSize = True
        Me.lbl5.Location = New System.Drawing.Point(251, 50)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(149, 13)
        Me.lbl5.TabIndex = 5
        Me.lbl5.Text = "Process Data Input Length [5]"
        '
        'lblBytes
        '
        Me.lblBytes.AutoSize = True
        Me.lblBytes.Location = New System.Drawing.Point(17, 23)
        Me.lblBytes.Name = "lblBytes"
        Me.lblBytes.Size = New System.Drawing.Size(33, 13)
        Me.lblBytes.TabIndex = 4
        Me.lblBytes.Text = "Bytes"
        '
        'lbl4
        '
        Me.lbl4.AutoSize = True
        Me.lbl4.Location = New System.Drawing.Point(17, 104)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(77, 13)
        Me.lbl4.TabIndex = 3
        Me.lbl4.Text = "Revision ID [4]"
        '
        'lbl3
        '
        Me.lbl3.AutoSize = True
        Me.lbl3.Location = New System.Drawing.Point(251, 103)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(129, 13)
        Me.lbl3.TabIndex = 2
        Me.lbl3.Text = "M-sequence Capability [3]"
        '
        'lbl2
        '
        Me.lbl2.AutoSize = True
        Me.lbl2.Location = New System.Drawing.Point(618, 50)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(94, 13)
        Me.lbl2.TabIndex = 1
        Me.lbl2.Text = "Min Cycle Time [2]"
        '
        'lbl1
        '
        Me.lbl1.AutoSize = True
        Me.lbl1.Location = New System.Drawing.Point(618, 76)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(109, 13)
        Me.lbl1.TabIndex = 0
        Me.lbl1.Text = "Master Cycle Time [1]"
        '
        'GBPD
        '
        Me.GBPD.Controls.Add(Me.cmdWritePDOut)
        Me.GBPD.Controls.Add(Me.lblWritePDOut)
        Me.GBPD.Controls.Add(Me.tbWritePDOut)
        Me.GBPD.Controls.Add(Me.tbPDOut)
        Me.GBPD.Controls.Add(Me.tbPDIn)
        Me.GBPD.Controls.Add(Me.lblPDOut)
        Me.GBPD.Controls.Add(Me.lblPDIn)
        Me.GBPD.Location = New System.Drawing.Point(3, 139)
        Me.GBPD.Name = "GBPD"
        Me.GBPD.Size = New System.Drawing.Size(920, 100)
        Me.GBPD.TabIndex = 1
        Me.GBPD.TabStop = False
        Me.GBPD.Text = "Process Data"
        '
        'cmdWritePDOut
        '
        Me.cmdWritePDOut.Location = New System.Drawing.Point(835, 72)
        Me.cmdWritePDOut.Name = "cmdWritePDOut"
        Me.cmdWritePDOut.Size = New System.Drawing.Size(79, 24)
        Me.cmdWritePDOut.TabIndex = 44
        Me.cmdWritePDOut.Text = "Write"
        Me.cmdWritePDOut.UseVisualStyleBackColor = True
        '
        'lblWritePDOut
        '
        Me.lblWritePDOut.AutoSize = True
        Me.lblWritePDOut.Location = New System.Drawing.Point(17, 78)
        Me.lblWritePDOut.Name = "lblWritePDOut"
        Me.lblWritePDOut.Size = New System.Drawing.Size(72, 13)
        Me.lblWritePDOut.TabIndex = 30
        Me.lblWritePDOut.Text = "Write Outputs"
        '
        'tbWritePDOut
        '
        Me.tbWritePDOut.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbWritePDOut.Location = New System.Drawing.Point(139, 74)
        Me.tbWritePDOut.Name = "tbWritePDOut"
        Me.tbWritePDOut.Size = New System.Drawing.Size(683, 21)
        Me.tbWritePDOut.TabIndex = 29
        '
        'tbPDOut
        '
        Me.tbPDOut.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPDOut.Location = New System.Drawing.Point(139, 47)
        Me.tbPDOut.Name = "tbPDOut"
        Me.tbPDOut.ReadOnly = True
        Me.tbPDOut.Size = New System.Drawing.Size(775, 21)
        Me.tbPDOut.TabIndex = 28
        '
        'tbPDIn
        '
        Me.tbPDIn.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbPDIn.Location = New System.Drawing.Point(139, 20)
        Me.tbPDIn.Name = "tbPDIn"
        Me.tbPDIn.ReadOnly = True
        Me.tbPDIn.Size = New System.Drawing.Size(775, 21)
        Me.tbPDIn.TabIndex = 26
        '
        'lblPDOut
        '
        Me.lblPDOut.AutoSize = True
        Me.lblPDOut.Location = New System.Drawing.Point(17, 51)
        Me.lblPDOut.Name = "lblPDOut"
        Me.lblPDOut.Size = New System.Drawing.Size(73, 13)
        Me.lblPDOut.TabIndex = 27
        Me.lblPDOut.Text = "Read Outputs"
        '
        'lblPDIn
        '
        Me.lblPDIn.AutoSize = True
        Me.lblPDIn.Location = New System.Drawing.Point(17, 23)
        Me.lblPDIn.Name = "lblPDIn"
        Me.lblPDIn.Size = New System.Drawing.Size(36, 13)
        Me.lblPDIn.TabIndex = 26
        Me.lblPDIn.Text = "Inputs"
        '
        'GBParameter
        '
        Me.GBParameter.Controls.Add(Me.chkChr)
        Me.GBParameter.Controls.Add(Me.chkDec)
        Me.GBParameter.Controls.Add(Me.chkHex)
        Me.GBParameter.Controls.Add(Me.tbWriteIndex)
        Me.GBParameter.Controls.Add(Me.tbReadIndex)
        Me.GBParameter.Controls.Add(Me.cmdWrite)
        Me.GBParameter.Controls.Add(Me.tbWriteData)
        Me.GBParameter.Controls.Add(Me.tbWriteSubindex)
        Me.GBParameter.Controls.Add(Me.cmdRead)
        Me.GBParameter.Controls.Add(Me.tbReadData)
        Me.GBParameter.Controls.Add(Me.lblData)
        Me.GBParameter.Controls.Add(Me.tbReadSubindex)
        Me.GBParameter.Controls.Add(Me.lblIndex)
        Me.GBParameter.Controls.Add(Me.lblSubindex)
        Me.GBParameter.Location = New System.Drawing.Point(3, 245)
        Me.GBParameter.Name = "GBParameter"
        Me.GBParameter.Size = New System.Drawing.Size(920, 99)
        Me.GBParameter.TabIndex = 2
        Me.GBParameter.TabStop = False
        Me.GBParameter.Text = "Parameter"
        '
        'chkChr
        '
        Me.chkChr.AutoSize = True
        Me.chkChr.Location = New System.Drawing.Point(444, 22)
        Me.chkChr.Name = "chkChr"
        Me.chkChr.Size = New System.Drawing.Size(46, 17)
        Me.chkChr.TabIndex = 43
        Me.chkChr.Text = "char"
        Me.chkChr.UseVisualStyleBackColor = True
        '
        'chkDec
        '
        Me.chkDec.AutoSize = True
        Me.chkDec.Location = New System.Drawing.Point(389, 22)
        Me.chkDec.Name = "chkDec"
        Me.chkDec.Size = New System.Drawing.Size(43, 17)
        Me.chkDec.TabIndex = 42
        Me.chkDec.Text = "dec"
        Me.chkDec.UseVisualStyleBackColor = True
        '
        'chkHex
        '
        Me.chkHex.AutoSize = True
        Me.chkHex.Checked = True
        Me.chkHex.Location = New System.Drawing.Point(333, 22)
        Me.chkHex.Name = "chkHex"
        Me.chkHex.Size = New System.Drawing.Size(42, 17)
        Me.chkHex.TabIndex = 41
        Me.chkHex.TabStop = True
        Me.chkHex.Text = "hex"
        Me.chkHex.UseVisualStyleBackColor = True
        '
        'tbWriteIndex
        '
        Me.tbWriteIndex.ContextMenuStrip = Me.CMSWriteIndex
        Me.tbWriteIndex.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbWriteIndex.Location = New System.Drawing.Point(20, 72)
        Me.tbWriteIndex.Name = "tbWriteIndex"
        Me.tbWriteIndex.Size = New System.Drawing.Size(94, 21)
        Me.tbWriteIndex.TabIndex = 40
        Me.tbWriteIndex.Text = "0"
        Me.tbWriteIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CMSWriteIndex
        '
        Me.CMSWriteIndex.Name = "CMSWriteIndex"
        Me.CMSWriteIndex.Size = New System.Drawing.Size(61, 4)
        '
        'tbReadIndex
        '
        Me.tbReadIndex.ContextMenuStrip = Me.CMSReadIndex
        Me.tbReadIndex.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbReadIndex.Location = New System.Drawing.Point(20, 46)
        Me.tbReadIndex.Name = "tbReadIndex"
        Me.tbReadIndex.Size = New System.Drawing.Size(94, 21)
        Me.tbReadIndex.TabIndex = 39
        Me.tbReadIndex.Text = "0"
        Me.tbReadIndex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CMSReadIndex
        '
        Me.CMSReadIndex.Name = "CMSReadIndex"
        Me.CMSReadIndex.Size = New System.Drawing.Size(61, 4)
        '
        'cmdWrite
        '
        Me.cmdWrite.Location = New System.Drawing.Point(835, 70)
        Me.cmdWrite.Name = "cmdWrite"
        Me.cmdWrite.Size = New System.Drawing.Size(79, 24)
        Me.cmdWrite.TabIndex = 38
        Me.cmdWrite.Text = "Write"
        Me.cmdWrite.UseVisualStyleBackColor = True
        '
        'tbWriteData
        '
        Me.tbWriteData.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbWriteData.Location = New System.Drawing.Point(225, 72)
        Me.tbWriteData.Name = "tbWriteData"
        Me.tbWriteData.Size = New System.Drawing.Size(597, 21)
        Me.tbWriteData.TabIndex = 37
        '
        'tbWriteSubindex
        '
        Me.tbWriteSubindex.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbWriteSubindex.Location = New System.Drawing.Point(139, 72)
        Me.tbWriteSubindex.Name = "tbWriteSubindex"
        Me.tbWriteSubindex.Size = New System.Drawing.Size(68, 21)
        Me.tbWriteSubindex.TabIndex = 35
        Me.tbWriteSubindex.Text = "0"
        Me.tbWriteSubindex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdRead
        '
        Me.cmdRead.Location = New System.Drawing.Point(835, 44)
        Me.cmdRead.Name = "cmdRead"
        Me.cmdRead.Size = New System.Drawing.Size(79, 24)
        Me.cmdRead.TabIndex = 34
        Me.cmdRead.Text = "Read"
        Me.cmdRead.UseVisualStyleBackColor = True
        '
        'tbReadData
        '
        Me.tbReadData.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbReadData.Location = New System.Drawing.Point(225, 46)
        Me.tbReadData.Name = "tbReadData"
        Me.tbReadData.ReadOnly = True
        Me.tbReadData.Size = New System.Drawing.Size(597, 21)
        Me.tbReadData.TabIndex = 33
        '
        'lblData
        '
        Me.lblData.AutoSize = True
        Me.lblData.Location = New System.Drawing.Point(222, 24)
        Me.lblData.Name = "lblData"
        Me.lblData.Size = New System.Drawing.Size(30, 13)
        Me.lblData.TabIndex = 32
        Me.lblData.Text = "Data"
        '
        'tbReadSubindex
        '
        Me.tbReadSubindex.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbReadSubindex.Location = New System.Drawing.Point(139, 46)
        Me.tbReadSubindex.Name = "tbReadSubindex"
        Me.tbReadSubindex.Size = New System.Drawing.Size(68, 21)
        Me.tbReadSubindex.TabIndex = 26
        Me.tbReadSubindex.Text = "0"
        Me.tbReadSubindex.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblIndex
        '
        Me.lblIndex.AutoSize = True
        Me.lblIndex.Location = New System.Drawing.Point(17, 24)
        Me.lblIndex.Name = "lblIndex"
        Me.lblIndex.Size = New System.Drawing.Size(60, 13)
        Me.lblIndex.TabIndex = 31
        Me.lblIndex.Text = "Index (dec)"
        '
        'lblSubindex
        '
        Me.lblSubindex.AutoSize = True
        Me.lblSubindex.Location = New System.Drawing.Point(136, 24)
        Me.lblSubindex.Name = "lblSubindex"
        Me.lblSubindex.Size = New System.Drawing.Size(79, 13)
        Me.lblSubindex.TabIndex = 29
        Me.lblSubindex.Text = "SubIndex (dec)"
        '
        'GBMessages
        '
        Me.GBMessages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.GBMessages.Controls.Add(Me.tbMessages)
        Me.GBMessages.Location = New System.Drawing.Point(3, 350)
        Me.GBMessages.Name = "GBMessages"
        Me.GBMessages.Size = New System.Drawing.Size(920, 221)
        Me.GBMessages.TabIndex = 3
        Me.GBMessages.TabStop = False
        Me.GBMessages.Text = "Message Box"
        '
        'tbMessages
        '
        Me.tbMessages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tbMessages.ContextMenuStrip = Me.CMSMessageBox
        Me.tbMessages.Font = New System.Drawing.Font("Courier New", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tbMessages.Location = New System.Drawing.Point(20, 19)
        Me.tbMessages.Multiline = True
        Me.tbMessages.Name = "tbMessages"
        Me.tbMessages.ReadOnly = True
        Me.tbMessages.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbMessages.Size = New System.Drawing.Size(894, 187)
        Me.tbMessages.TabIndex = 39
        Me.tbMessages.WordWrap = False
        '
        'CMSMessageBox
        '
        Me.CMSMessageBox.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CMSMessageBox_Clear})
        Me.CMSMessageBox.Name = "CMSMessageBox"
        Me.CMSMessageBox.Size = New System.Drawing.Size(102, 26)
        '
        'CMSMessageBox_Clear
        '
        Me.CMSMessageBox_Clear.Name = "CMSMessageBox_Clear"
        Me.CMSMessageBox_Clear.Size = New System.Drawing.Size(101, 22)
        Me.CMSMessageBox_Clear.Text = "Clear"
        '
        'TimerProcessData
        '
        Me.TimerProcessData.Interval = 1000
        '
        'ucGeneric
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.GBMessages)
        Me.Controls.Add(Me.GBParameter)
        Me.Controls.Add(Me.GBPD)
        Me.Controls.Add(Me.GBDPP1)
        Me.Name = "ucGeneric"
        Me.Size = New System.Drawing.Size(930, 584)
        Me.GBDPP1.ResumeLayout(False)
        Me.GBDPP1.PerformLayout()
        Me.GBPD.ResumeLayout(False)
        Me.GBPD.PerformLayout()
        Me.GBParameter.ResumeLayout(False)
        Me.GBParameter.PerformLayout()
        Me.GBMessages.ResumeLayout(False)
        Me.GBMessages.PerformLayout()
        Me.CMSMessageBox.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GBDPP1 As System.Windows.Forms.GroupBox
    Friend WithEvents GBPD As System.Windows.Forms.GroupBox
    Friend WithEvents GBParameter As System.Windows.Forms.GroupBox
    Friend WithEvents GBMessages As System.Windows.Forms.GroupBox
    Friend WithEvents lblBytes As System.Windows.Forms.Label
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents tb8 As System.Windows.Forms.TextBox
    Friend WithEvents tb7 As System.Windows.Forms.TextBox
    Friend WithEvents tb6 As System.Windows.Forms.TextBox
    Friend WithEvents tb5 As System.Windows.Forms.TextBox
    Friend WithEvents tb4 As System.Windows.Forms.TextBox
    Friend WithEvents tb3 As System.Windows.Forms.TextBox
    Friend WithEvents tb2 As System.Windows.Forms.TextBox
    Friend WithEvents tb1 As System.Windows.Forms.TextBox
    Friend WithEvents tbBytes As System.Windows.Forms.TextBox
    Friend WithEvents cbISDU As System.Windows.Forms.CheckBox
    Friend WithEvents cbSIO As System.Windows.Forms.CheckBox
    Friend WithEvents lbl6B As System.Windows.Forms.Label
    Friend WithEvents lbl5B As System.Windows.Forms.Label
    Friend WithEvents lbl2ms As System.Windows.Forms.Label
    Friend WithEvents lbl1ms As System.Windows.Forms.Label
    Friend WithEvents tbPDOut As System.Windows.Forms.TextBox
    Friend WithEvents tbPDIn As System.Windows.Forms.TextBox
    Friend WithEvents lblPDOut As System.Windows.Forms.Label
    Friend WithEvents lblPDIn As System.Windows.Forms.Label
    Friend WithEvents tbReadData As System.Windows.Forms.TextBox
    Friend WithEvents lblData As System.Windows.Forms.Label
    Friend WithEvents tbReadSubindex As System.Windows.Forms.TextBox
    Friend WithEvents lblIndex As System.Windows.Forms.Label
    Friend WithEvents lblSubindex As System.Windows.Forms.Label
    Friend WithEvents cmdWrite As System.Windows.Forms.Button
    Friend WithEvents tbWriteData As System.Windows.Forms.TextBox
    Friend WithEvents tbWriteSubindex As System.Windows.Forms.TextBox
    Friend WithEvents cmdRead As System.Windows.Forms.Button
    Friend WithEvents tbMessages As System.Windows.Forms.TextBox
    Friend WithEvents tbWriteIndex As System.Windows.Forms.TextBox
    Friend WithEvents CMSWriteIndex As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tbReadIndex As System.Windows.Forms.TextBox
    Friend WithEvents CMSReadIndex As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents TimerProcessData As System.Windows.Forms.Timer
    Friend WithEvents chkChr As System.Windows.Forms.RadioButton
    Friend WithEvents chkDec As System.Windows.Forms.RadioButton
    Friend WithEvents chkHex As System.Windows.Forms.RadioButton
    Friend WithEvents CMSMessageBox As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMSMessageBox_Clear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TT_Messagebox As System.Windows.Forms.ToolTip
    Friend WithEvents lblWritePDOut As System.Windows.Forms.Label
    Friend WithEvents tbWritePDOut As System.Windows.Forms.TextBox
    Friend WithEvents cmdWritePDOut As System.Windows.Forms.Button

End Class
