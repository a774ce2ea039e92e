<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucIODD
    Inherits System.Windows.Forms.UserControl

    'Das UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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
        Me.RTB = New System.Windows.Forms.RichTextBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TS = New System.Windows.Forms.ToolStrip()
        Me.TS_Navigate = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TS_Navi_IODevice = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_DeviceIdentity = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Navi_Features = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_DataTypeCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_VariableCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_ProcessDataCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_ErrortypeCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_EventCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Navi_ProcessDataRefCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_MenuCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Navi_CommNetworkProfile = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Navi_ExternalTextCollection = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Sep1 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Search_fw = New System.Windows.Forms.ToolStripButton()
        Me.TS_Search_bw = New System.Windows.Forms.ToolStripButton()
        Me.TS_Search = New System.Windows.Forms.ToolStripButton()
        Me.TS_Search_TB = New System.Windows.Forms.ToolStripTextBox()
        Me.TS_Sep2 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Edit = New System.Windows.Forms.ToolStripButton()
        Me.TS_Check = New System.Windows.Forms.ToolStripButton()
        Me.TS_Convert10 = New System.Windows.Forms.ToolStripButton()
        Me.TS_Save = New System.Windows.Forms.ToolStripDropDownButton()
        Me.TS_Save_SubstituteInDatabase = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Save_SaveAs = New System.Windows.Forms.ToolStripMenuItem()
        Me.TS_Open = New System.Windows.Forms.ToolStripButton()
        Me.TS_Sep3 = New System.Windows.Forms.ToolStripSeparator()
        Me.TS_Revert = New System.Windows.Forms.ToolStripButton()
        Me.tbIODD = New System.Windows.Forms.TextBox()
        Me.lblIODD = New System.Windows.Forms.Label()
        Me.tbRow = New System.Windows.Forms.TextBox()
        Me.lblRow = New System.Windows.Forms.Label()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.tbOutput = New System.Windows.Forms.TextBox()
        Me.TS.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.SuspendLayout()
        '
        'RTB
        '
        Me.RTB.BackColor = System.Drawing.Color.White
        Me.RTB.Dock = System.Windows.Forms.DockStyle.Fill
        Me.RTB.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RTB.Location = New System.Drawing.Point(0, 0)
        Me.RTB.Name = "RTB"
        Me.RTB.ReadOnly = True
        Me.RTB.Size = New System.Drawing.Size(792, 338)
        Me.RTB.TabIndex = 0
        Me.RTB.Text = ""
        Me.RTB.WordWrap = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'TS
        '
        Me.TS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Navigate, Me.TS_Sep1, Me.TS_Search_fw, Me.TS_Search_bw, Me.TS_Search, Me.TS_Search_TB, Me.TS_Sep2, Me.TS_Edit, Me.TS_Check, Me.TS_Convert10, Me.TS_Save, Me.TS_Open, Me.TS_Sep3, Me.TS_Revert})
        Me.TS.Location = New System.Drawing.Point(0, 0)
        Me.TS.Name = "TS"
        Me.TS.Size = New System.Drawing.Size(795, 25)
        Me.TS.TabIndex = 1
        Me.TS.Text = "ToolStrip1"
        '
        'TS_Navigate
        '
        Me.TS_Navigate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Navigate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Navi_IODevice, Me.TS_Navi_DeviceIdentity, Me.ToolStripMenuItem1, Me.TS_Navi_Features, Me.TS_Navi_DataTypeCollection, Me.TS_Navi_VariableCollection, Me.TS_Navi_ProcessDataCollection, Me.TS_Navi_ErrortypeCollection, Me.TS_Navi_EventCollection, Me.ToolStripMenuItem2, Me.TS_Navi_ProcessDataRefCollection, Me.TS_Navi_MenuCollection, Me.ToolStripMenuItem3, Me.TS_Navi_CommNetworkProfile, Me.TS_Navi_ExternalTextCollection})
        Me.TS_Navigate.Image = My.Resources.Resources.Navigate
        Me.TS_Navigate.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Navigate.Name = "TS_Navigate"
        Me.TS_Navigate.Size = New System.Drawing.Size(29, 22)
        Me.TS_Navigate.Text = "ToolStripDropDownButton1"
        Me.TS_Navigate.ToolTipText = "Navigate"
        '
        'TS_Navi_IODevice
        '
        Me.TS_Navi_IODevice.Name = "TS_Navi_IODevice"
        Me.TS_Navi_IODevice.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_IODevice.Text = "IODevice"
        '
        'TS_Navi_DeviceIdentity
        '
        Me.TS_Navi_DeviceIdentity.Name = "TS_Navi_DeviceIdentity"
        Me.TS_Navi_DeviceIdentity.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_DeviceIdentity.Text = "DeviceIdentity"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(206, 6)
        '
        'TS_Navi_Features
        '
        Me.TS_Navi_Features.Name = "TS_Navi_Features"
        Me.TS_Navi_Features.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_Features.Text = "Features"
        '
        'TS_Navi_DataTypeCollection
        '
        Me.TS_Navi_DataTypeCollection.Name = "TS_Navi_DataTypeCollection"
        Me.TS_Navi_DataTypeCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_DataTypeCollection.Text = "DatatypeCollection"
        '
        'TS_Navi_VariableCollection
        '
        Me.TS_Navi_VariableCollection.Name = "TS_Navi_VariableCollection"
        Me.TS_Navi_VariableCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_VariableCollection.Text = "VariableCollection"
        '
        'TS_Navi_ProcessDataCollection
        '
        Me.TS_Navi_ProcessDataCollection.Name = "TS_Navi_ProcessDataCollection"
        Me.TS_Navi_ProcessDataCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_ProcessDataCollection.Text = "ProcessDataCollection"
        '
        'TS_Navi_ErrortypeCollection
        '
        Me.TS_Navi_ErrortypeCollection.Name = "TS_Navi_ErrortypeCollection"
        Me.TS_Navi_ErrortypeCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_ErrortypeCollection.Text = "ErrortypeCollection"
        '
        'TS_Navi_EventCollection
        '
        Me.TS_Navi_EventCollection.Name = "TS_Navi_EventCollection"
        Me.TS_Navi_EventCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_EventCollection.Text = "EventCollection"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(206, 6)
        '
        'TS_Navi_ProcessDataRefCollection
        '
        Me.TS_Navi_ProcessDataRefCollection.Name = "TS_Navi_ProcessDataRefCollection"
        Me.TS_Navi_ProcessDataRefCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_ProcessDataRefCollection.Text = "ProcessDataRefCollection"
        '
        'TS_Navi_MenuCollection
        '
        Me.TS_Navi_MenuCollection.Name = "TS_Navi_MenuCollection"
        Me.TS_Navi_MenuCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_MenuCollection.Text = "MenuCollection"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(206, 6)
        '
        'TS_Navi_CommNetworkProfile
        '
        Me.TS_Navi_CommNetworkProfile.Name = "TS_Navi_CommNetworkProfile"
        Me.TS_Navi_CommNetworkProfile.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_CommNetworkProfile.Text = "CommNetworkProfile"
        '
        'TS_Navi_ExternalTextCollection
        '
        Me.TS_Navi_ExternalTextCollection.Name = "TS_Navi_ExternalTextCollection"
        Me.TS_Navi_ExternalTextCollection.Size = New System.Drawing.Size(209, 22)
        Me.TS_Navi_ExternalTextCollection.Text = "ExternalTextCollection"
        '
        'TS_Sep1
        '
        Me.TS_Sep1.Name = "TS_Sep1"
        Me.TS_Sep1.Size = New System.Drawing.Size(6, 25)
        '
        'TS_Search_fw
        '
        Me.TS_Search_fw.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Search_fw.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Search_fw.Image = My.Resources.Resources.Search_Right
        Me.TS_Search_fw.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Search_fw.Name = "TS_Search_fw"
        Me.TS_Search_fw.Size = New System.Drawing.Size(23, 22)
        Me.TS_Search_fw.Text = "forward"
        Me.TS_Search_fw.ToolTipText = "Search foreward"
        '
        'TS_Search_bw
        '
        Me.TS_Search_bw.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Search_bw.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Search_bw.Image = My.Resources.Resources.Search_Left
        Me.TS_Search_bw.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Search_bw.Name = "TS_Search_bw"
        Me.TS_Search_bw.Size = New System.Drawing.Size(23, 22)
        Me.TS_Search_bw.Text = "backward"
        Me.TS_Search_bw.ToolTipText = "Search backward"
        '
        'TS_Search
        '
        Me.TS_Search.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Search.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Search.Image = My.Resources.Resources.Search
        Me.TS_Search.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Search.Name = "TS_Search"
        Me.TS_Search.Size = New System.Drawing.Size(23, 22)
        Me.TS_Search.Text = "Search"
        Me.TS_Search.ToolTipText = "Search"
        '
        'TS_Search_TB
        '
        Me.TS_Search_TB.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Search_TB.Name = "TS_Search_TB"
        Me.TS_Search_TB.Size = New System.Drawing.Size(100, 25)
        Me.TS_Search_TB.ToolTipText = "Search Text"
        '
        'TS_Sep2
        '
        Me.TS_Sep2.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.TS_Sep2.Name = "TS_Sep2"
        Me.TS_Sep2.Size = New System.Drawing.Size(6, 25)
        '
        'TS_Edit
        '
        Me.TS_Edit.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Edit.Image = My.Resources.Resources.Edit
        Me.TS_Edit.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Edit.Name = "TS_Edit"
        Me.TS_Edit.Size = New System.Drawing.Size(23, 22)
        Me.TS_Edit.ToolTipText = "Enable Editing"
        '
        'TS_Check
        '
        Me.TS_Check.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Check.Image = My.Resources.Resources.Check
        Me.TS_Check.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Check.Name = "TS_Check"
        Me.TS_Check.Size = New System.Drawing.Size(23, 22)
        Me.TS_Check.ToolTipText = "Check with IODD Checker"
        '
        'TS_Convert10
        '
        Me.TS_Convert10.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Convert10.Image = My.Resources.Resources.Convert10
        Me.TS_Convert10.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Convert10.Name = "TS_Convert10"
        Me.TS_Convert10.Size = New System.Drawing.Size(23, 22)
        Me.TS_Convert10.ToolTipText = "Convert to V1.0.1"
        '
        'TS_Save
        '
        Me.TS_Save.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Save.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TS_Save_SubstituteInDatabase, Me.TS_Save_SaveAs})
        Me.TS_Save.Image = My.Resources.Resources.Save
        Me.TS_Save.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Save.Name = "TS_Save"
        Me.TS_Save.Size = New System.Drawing.Size(29, 22)
        Me.TS_Save.ToolTipText = "Save"
        '
        'TS_Save_SubstituteInDatabase
        '
        Me.TS_Save_SubstituteInDatabase.Name = "TS_Save_SubstituteInDatabase"
        Me.TS_Save_SubstituteInDatabase.Size = New System.Drawing.Size(161, 22)
        Me.TS_Save_SubstituteInDatabase.Text = "Save in database"
        '
        'TS_Save_SaveAs
        '
        Me.TS_Save_SaveAs.Name = "TS_Save_SaveAs"
        Me.TS_Save_SaveAs.Size = New System.Drawing.Size(161, 22)
        Me.TS_Save_SaveAs.Text = "Save as"
        '
        'TS_Open
        '
        Me.TS_Open.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Open.Image = My.Resources.Resources.Open
        Me.TS_Open.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Open.Name = "TS_Open"
        Me.TS_Open.Size = New System.Drawing.Size(23, 22)
        Me.TS_Open.ToolTipText = "Open Working Copy"
        '
        'TS_Sep3
        '
        Me.TS_Sep3.Name = "TS_Sep3"
        Me.TS_Sep3.Size = New System.Drawing.Size(6, 25)
        '
        'TS_Revert
        '
        Me.TS_Revert.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TS_Revert.Image = My.Resources.Resources.Revert
        Me.TS_Revert.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TS_Revert.Name = "TS_Revert"
        Me.TS_Revert.Size = New System.Drawing.Size(23, 22)
        Me.TS_Revert.Text = "ToolStripButton1"
        Me.TS_Revert.ToolTipText = "Revert to original IODD"
        '
        'tbIODD
        '
        Me.tbIODD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tbIODD.Location = New System.Drawing.Point(59, 551)
        Me.tbIODD.Name = "tbIODD"
        Me.tbIODD.ReadOnly = True
        Me.tbIODD.Size = New System.Drawing.Size(370, 20)
        Me.tbIODD.TabIndex = 2
        '
        'lblIODD
        '
        Me.lblIODD.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblIODD.AutoSize = True
        Me.lblIODD.Location = New System.Drawing.Point(3, 554)
        Me.lblIODD.Name = "lblIODD"
        Me.lblIODD.Size = New System.Drawing.Size(34, 13)
        Me.lblIODD.TabIndex = 3
        Me.lblIODD.Text = "IODD"
        '
        'tbRow
        '
        Me.tbRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tbRow.Location = New System.Drawing.Point(718, 551)
        Me.tbRow.Name = "tbRow"
        Me.tbRow.ReadOnly = True
        Me.tbRow.Size = New System.Drawing.Size(70, 20)
        Me.tbRow.TabIndex = 4
        Me.tbRow.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblRow
        '
        Me.lblRow.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRow.AutoSize = True
        Me.lblRow.Location = New System.Drawing.Point(674, 554)
        Me.lblRow.Name = "lblRow"
        Me.lblRow.Size = New System.Drawing.Size(29, 13)
        Me.lblRow.TabIndex = 5
        Me.lblRow.Text = "Row"
        '
        'Timer2
        '
        Me.Timer2.Interval = 1000
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 28)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.RTB)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.tbOutput)
        Me.SplitContainer1.Size = New System.Drawing.Size(792, 517)
        Me.SplitContainer1.SplitterDistance = 338
        Me.SplitContainer1.TabIndex = 6
        '
        'tbOutput
        '
        Me.tbOutput.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tbOutput.Location = New System.Drawing.Point(0, 0)
        Me.tbOutput.Multiline = True
        Me.tbOutput.Name = "tbOutput"
        Me.tbOutput.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.tbOutput.Size = New System.Drawing.Size(792, 175)
        Me.tbOutput.TabIndex = 0
        '
        'ucIODD
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.lblRow)
        Me.Controls.Add(Me.tbRow)
        Me.Controls.Add(Me.lblIODD)
        Me.Controls.Add(Me.tbIODD)
        Me.Controls.Add(Me.TS)
        Me.Name = "ucIODD"
        Me.Size = New System.Drawing.Size(795, 574)
        Me.TS.ResumeLayout(False)
        Me.TS.PerformLayout()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        Me.SplitContainer1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RTB As System.Windows.Forms.RichTextBox
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TS As System.Windows.Forms.ToolStrip
    Friend WithEvents TS_Search_TB As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TS_Search As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Navigate As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TS_Navi_IODevice As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_DeviceIdentity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_CommNetworkProfile As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_ExternalTextCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Sep1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_Sep2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_Search_bw As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Search_fw As System.Windows.Forms.ToolStripButton
    Friend WithEvents tbIODD As System.Windows.Forms.TextBox
    Friend WithEvents lblIODD As System.Windows.Forms.Label
    Friend WithEvents tbRow As System.Windows.Forms.TextBox
    Friend WithEvents lblRow As System.Windows.Forms.Label
    Friend WithEvents TS_Edit As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Check As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Sep3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TS_Save As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents TS_Open As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Save_SubstituteInDatabase As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Save_SaveAs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Convert10 As System.Windows.Forms.ToolStripButton
    Friend WithEvents TS_Revert As System.Windows.Forms.ToolStripButton
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents TS_Navi_Features As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_DataTypeCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_VariableCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_ProcessDataCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_ErrortypeCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_EventCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_ProcessDataRefCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TS_Navi_MenuCollection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents tbOutput As System.Windows.Forms.TextBox

End Class
