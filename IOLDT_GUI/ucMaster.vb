' Declares the fields and designer-created controls of a user control tied to an IO-Link master,
' so the control's other code can share this state. It keeps the user role, languages, project and
' configuration mode, delegates for opening, closing, showing and flagging changes to device GUIs,
' catalog interfaces, and busy, waiting, error and data fields for data-storage content transfers.
' The constructor builds the controls through InitializeComponent, and Dispose releases the
' designer component container before the base control.
Imports IOLDT_CI.CI.eError
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.ComponentModel
Imports IOLDT_M.Master_Interface
Imports IOLDT_D.Device_Interface

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class ucMaster
    Inherits System.Windows.Forms.UserControl

    ''' <summary>The IO-Link Master which belongs to this user-control</summary>
    Public IOLM As IOLDT_M.Master_Interface
    Private doNothing As Boolean = False
    ''' <summary>The actual user-role</summary>
    Private vUserRole As IOLDT_D.Device_Interface.eUserRole
    ''' <summary>The actual language</summary>
    Private vLanguage As String
    Private vIODDLanguage As String
    ''' <summary>The actual project</summary>
    Private vProject As IOLDT_P.clsProject
    ''' <summary>Flag to select fixed configuration or project configuration</summary>
    Private vFixedConfiguration As Boolean
    ''' <summary>
    ''' Starting as an empty array rather than Nothing lets code read its length or loop over it
    ''' before any menu items are added.
    ''' </summary>
    Private CMS_Mode_Array() As ToolStripMenuItem = {}
    Private CMS_ModeDetails_Array() As ToolStripMenuItem = {}
    ''' <summary>EventHandler to show a device-ucDeviceGUI inside parentGuiControl</summary>
    Private GUI_Device_Open As IOLDT_M.Master_Interface.dlg_Device_GUI_open
    ''' <summary>EventHandler to delete a device-ucDeviceGUI inside parentGuiControl</summary>
    Private GUI_Device_Close As IOLDT_M.Master_Interface.dlg_Device_GUI_Close
    ''' <summary>EventHandler to show the device-ucDeviceGUI inside parentGuiControl and hide others</summary>
    Private GUI_Device_Show As IOLDT_M.Master_Interface.dlg_Device_GUI_show
    ''' <summary>EventHandler raised after changing something which needs to be stored</summary>
    Private GUI_Device_Changed As IOLDT_M.Master_Interface.dlg_GUI_changed
    Private dlgImportIODD As IOLDT_M.Master_Interface.dlg_ImportIODD
    Private MCtg_BL As IOLDT_MC.MasterCatalogBLInterface
    Private DCtg_BL As IOLDT_DC.DeviceCatalogBLInterface
    ''' <summary>
    ''' Integer counter that starts at zero.
    ''' </summary>
    Private TimerSIOSema As Integer = 0
    Private SelectedRow As Integer = 0
    Private mouseLocation As System.Windows.Forms.DataGridViewCellEventArgs
    ''' <summary>
    ''' Field initializers run before the constructor body, so this dialog exists before
    ''' InitializeComponent runs, and each control instance gets its own dialog.
    ''' </summary>
    Private frmCIOLC As frmCheckIOLConfig = New frmCheckIOLConfig()
    Private cmd_CheckConfig_active As Boolean = False
    Private DSContentUpDown_Busy As Boolean = False
    Private DSContentUpDown_Waiting As Boolean = False
    ''' <summary>
    ''' Assigning Nothing to an enum field gives the enum's zero value, which is also its default.
    ''' </summary>
    Private DSContentUpDown_Error As IOLDT_CI.CI.eError = Nothing
    ''' <summary>
    ''' Stays Nothing until some code assigns a buffer, so readers must handle the unassigned case.
    ''' </summary>
    Private DSContentUpDown_Data() As Byte

    ''' <summary>
    ''' InitializeComponent creates and lays out every WithEvents control declared below, so none of
    ''' them may be used before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base control is disposed even if disposing the
        ' component container throws.
        Try
            ' When disposing is False the call comes from finalization, so the managed component
            ' container is left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods handle these controls' events through Handles clauses.
    ''' </summary>
    Friend WithEvents tb_IOLM_MAC As System.Windows.Forms.TextBox
    Friend WithEvents GB_ProcessData As System.Windows.Forms.GroupBox
    Friend WithEvents GB_DS As System.Windows.Forms.GroupBox
    Friend WithEvents GB_Identification As System.Windows.Forms.GroupBox
    Friend WithEvents CMS_DGV_Ports_Mode As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS_DGV_Ports_Device As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CMS_DGV_Ports_Device_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents lbl_OutputDev As System.Windows.Forms.Label
    Friend WithEvents cmd_Online As System.Windows.Forms.Button
    Friend WithEvents TT As System.Windows.Forms.ToolTip
    Friend WithEvents TimerSIO As System.Windows.Forms.Timer
    Friend WithEvents lbl_UniqueId As System.Windows.Forms.Label
    Friend WithEvents tb_UniqueId As System.Windows.Forms.TextBox
    Friend WithEvents chk_Adapter As System.Windows.Forms.CheckBox
    Friend WithEvents lbl_0x As System.Windows.Forms.Label
    Friend WithEvents tb_SA As System.Windows.Forms.TextBox
    Friend WithEvents lbl_SA As System.Windows.Forms.Label
    Friend WithEvents CMS_DGV_Ports_Device_ImportIODD As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelPLC As System.Windows.Forms.Panel
    ''' <summary>
    ''' Columns of the port grid, and right-click events on it can open the mode and device context
    ''' menus declared above.
    ''' </summary>
    Friend WithEvents p_Module As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_Port As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_Pin As System.Windows.Forms.DataGridViewTextBoxColumn
    ''' <summary>
    ''' An image column, so its cells hold pictures instead of text, like the output and input
    ''' columns.
    ''' </summary>
    Friend WithEvents p_PortType As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents p_Mode As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_ModeDetails As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_Vendor As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_Device As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents p_Out As System.Windows.Forms.DataGridViewImageColumn
    Friend WithEvents p_Inp As System.Windows.Forms.DataGridViewImageColumn

End Class
