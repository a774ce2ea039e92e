' Shows the variables or process data of a connected device as a grid with collapsible header
' rows, lets the user edit values and send them to the device, and polls process data while
' active. A caller first calls open to bind the device interface and callbacks, then AddRow once
' per row in display order, so Rows(i) always matches grid row i. ShowRows works out visibility
' from collapse flags and header conditions. Edits pass through DGV_CellLeave and DGV_CellEndEdit
' into the device instance and then on to optional writes, and reads started by clicks come back
' in DGV_CellClick1. In process data mode, Activate starts TimerProcessData, whose tick issues
' reads that finish in ViewPDIN and ViewPDOUT; TimerProcessDataSema counts the replies still due
' before the timer restarts, and Watchdog restarts polling that has stalled.
Imports IOLDT_D
Imports IOLDT_DC
Imports IOLDT_DC.clsDeviceType
Imports IOLDT_CI
Imports IOLDT_C.modCommon

Public Class ucStructuredTable

    ''' <summary>
    ''' Must be set by open before AddRow or any grid event; every row looks up its value through
    ''' D.Instance or D.VariableInstance using the row's index, subindex and varType.
    ''' </summary>
    Private D As Device_Interface               ' connection to data 
    ''' <summary>
    ''' Selects process data mode: the Bool column replaces the RW and State columns,
    ''' header-independent state display and reads on click are skipped, and AddRow leaves read-only
    ''' values blank for the poll to fill.
    ''' </summary>
    Private vIsProcessData As Boolean = False
    ''' <summary>
    ''' These callbacks may be Nothing, and each call site checks them, except TimerConti_Tick,
    ''' which runs only when CellEndEdit found vConditionChanged set.
    ''' </summary>
    Private vConditionChanged As ConditionChanged
    Private vValueEdited As ValueEdited
    Private vCollapseStateChanged As CollapseStateChanged
    ''' <summary>
    ''' Set by the caller; while True, ISDU edits show a message instead of being written, and
    ''' process data output writes and polling are skipped.
    ''' </summary>
    Public WrongDevice As Boolean = False
    ''' <summary>
    ''' True between Activate and Deactivate; Watchdog_Tick restarts polling only while this is set.
    ''' </summary>
    Private activated As Boolean
    ''' <summary>
    ''' Set on every TimerProcessData tick and cleared on every Watchdog tick, so a watchdog tick
    ''' that finds it False knows no poll tick happened in the last watchdog period.
    ''' </summary>
    Private WatchDogFlag As Boolean
    ''' <summary>
    ''' Decides which cell AddRow builds for the Value column: a text cell, a combo box of the
    ''' enumeration names, a button that sends ButtonValue, or a combo box that also accepts typed
    ''' text (made DropDown style in DGV_EditingControlShowing).
    ''' </summary>
    Public Enum eValueType
        text = 1
        enumeration = 2
        button = 3
        valueRangeWithEnum = 4
    End Enum
    ''' <summary>
    ''' Addressing and formatting for a value row: index, subindex and varType locate the instance
    ''' item, and DisplayFormat, Gradient and Offset are passed unchanged to every GetValueUI and
    ''' PutValueUI call for it.
    ''' </summary>
    Public Class clsValue                                       ' addition data for table

        Public ValueType As eValueType = eValueType.text
        Public varType As clsDeviceType.eVarType = 0        ' Variable Type (ISDU, ProcessDataIn, ProcessDataOut, ...)
        Public index As Integer = 0
        Public subindex As Integer = 0
        Public VariableId As String = ""
        Public AccessRights As clsIODD.eAccessRights = 0
        Public DisplayFormat As String = ""
        Public Gradient As String = ""
        Public Offset As String = ""
        ''' <summary>
        ''' For button rows, compared with each SingleValue's Value to choose the button caption,
        ''' and written into the instance item when the button is clicked.
        ''' </summary>
        Public ButtonValue As String = ""
        ''' <summary>
        ''' Used in process data mode to decide whether the Bool column shows an on/off icon and
        ''' whether clicking it toggles the output.
        ''' </summary>
        Public IsBoolean As Boolean = False
        Public Unit As String = ""
        ''' <summary>
        ''' Set by AddRow to the position of the current value among the SingleValue names; stays 0
        ''' when no name matches.
        ''' </summary>
        Public LastSelectedIndex As Integer = 0

    End Class

    ''' <summary>
    ''' One grid row; header rows use only the name, level, collapsed flag and condition, while
    ''' value rows must have Value set, since most members read Value without a check.
    ''' </summary>
    Public Class clsRow
        Private D As Device_Interface
        Public HeaderName As String = ""
        Public Description As String = ""
        Public Level As Integer = 0
        Public isHeader As Boolean = False
        Public collapsed As Boolean = False
        ''' <summary>
        ''' Used for header rows by ShowRows; when variableId compares equal to an empty string (as
        ''' a default Nothing string does with VB's = operator), the header has no condition.
        ''' </summary>
        Public condition As clsIODD.s_Condition = Nothing
        Public Value As clsValue = Nothing

        ''' <summary>
        ''' Keeps the device interface so State and Err can read the instance item this row points
        ''' to.
        ''' </summary>
        Public Sub New(ByRef pD As Device_Interface)
            D = pD
        End Sub

        ''' <summary>
        ''' For value rows, reports the state stored on the instance item, or empty when the
        ''' instance has no item at this subindex.
        ''' </summary>
        Public Function State() As e_VariableState
            If Not isHeader Then
                If Not IsNothing(D.Instance(Value.index, Value.varType).Value.InstanceItemValue(Value.subindex)) Then
                    Return D.Instance(Value.index, Value.varType).Value.InstanceItemValue(Value.subindex).State
                Else
                    Return e_VariableState.empty
                End If
            End If
        End Function

        ''' <summary>
        ''' Turns the error code stored on the instance item into text with D.GetErrorText;
        ''' ShowState uses it as the tooltip for read and write errors, and headers get an empty
        ''' string.
        ''' </summary>
        Public Function Err() As String
            If Not isHeader Then
                Dim errCode As Integer = D.Instance(Value.index, Value.varType).Value.InstanceItemValue(Value.subindex).Err
                Dim errorText As String = D.GetErrorText(errCode)
                Return errorText
            End If
            Return ""
        End Function
    End Class

    ''' <summary>
    ''' Raised with the index and subindex of a variable whose change may alter conditions
    ''' elsewhere; isCommand is True only when it follows a button command.
    ''' </summary>
    Public Delegate Sub ConditionChanged(ByVal index As Integer, ByVal subindex As Integer, ByVal isCommand As Boolean)
    ''' <summary>
    ''' Raised after an edit is accepted and after write outcomes, so the owner can refresh
    ''' dependent views.
    ''' </summary>
    Public Delegate Sub ValueEdited()
    ''' <summary>
    ''' Raised after a header row is expanded or collapsed by a click.
    ''' </summary>
    Public Delegate Sub CollapseStateChanged()

    ''' <summary>
    ''' Starts empty and grows by one per AddRow; its indices are always the same as the grid's row
    ''' indices, which every handler relies on when it uses e.RowIndex on both.
    ''' </summary>
    Private Rows(-1) As clsRow
    ''' <summary>
    ''' Spaces of indentation per level; level 2 indents by 16 spaces, and the indent is cut to the
    ''' length of the space literal in GetTab and GetHeader.
    ''' </summary>
    Private Const TabFactor As Integer = 8
    ''' <summary>
    ''' Text captured by DGV_CellLeave from a combo box cell; DGV_Cell_CB_Flag tells DGV_CellEndEdit
    ''' to use it instead of the committed cell value.
    ''' </summary>
    Private DGV_Cell_Value As String = ""
    Private DGV_Cell_CB_Flag As Boolean = False
    Private DGV_Cell_Left As Point      ' the cell whose text DGV_CellLeave kept
    ''' <summary>
    ''' True while a process data output write is waiting for confirmation; the poll then skips
    ''' reading outputs and ViewPDOUT ignores replies, so the value just written is not overwritten
    ''' by an older image.
    ''' </summary>
    Private PDOutWriteRunning As Boolean = False


    'Timer Addition
    Private TimerConti_Enable As Boolean = False
    ''' <summary>
    ''' Variable for which TimerConti_Tick raises a delayed ConditionChanged after a successful ISDU
    ''' write.
    ''' </summary>
    Private TimerConti_Index As Integer = 0
    Private TimerConti_Subindex As Integer = 0

    'ComboBox Handler Addition
    Private cbRowIndex As Integer = 0

    ''' <summary>
    ''' Set by CellMouseClick1 when a button command's write is confirmed; DGV_CellMouseClick polls
    ''' it while waiting.
    ''' </summary>
    Private sync As Boolean = False

    ''' <summary>
    ''' Column 1 holds the access rights and column 4 the state; the click handler relies on the
    ''' same indexes, with column 0 for names and column 2 for values.
    ''' </summary>
    Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        DGV.Columns(1).ToolTipText = "Access Rights"
        ' Builds the multi-line State column tooltip from localized texts, each looked up by key
        ' with the English text as fallback.
        Dim t As String = ""
        t &= msg("VariableStateTT_1", "State of the variable") & vbCrLf
        t &= msg("VariableStateTT_2", "  'i'  = initial") & vbCrLf
        t &= msg("VariableStateTT_3", "  'e' = empty") & vbCrLf
        t &= msg("VariableStateTT_4", "  'd' = synchronized with the device in this session") & vbCrLf
        t &= msg("VariableStateTT_8", "  'c' = edited") & vbCrLf
        t &= msg("VariableStateTT_5", "  'r'  = read error; tooltip shows the error") & vbCrLf
        t &= msg("VariableStateTT_6", "  'w' = write error; tooltip shows the error") & vbCrLf
        t &= msg("VariableStateTT_7", "  ' '   = database") & vbCrLf
        DGV.Columns(4).ToolTipText = t
    End Sub

    ''' <summary>
    ''' Lets open re-run itself on the grid's thread through Invoke.
    ''' </summary>
    Private Delegate Sub dlg_open(ByRef pD As Device_Interface, _
                    ByVal isProcessData As Boolean, _
                    ByRef CB_ConditionChanged As ConditionChanged, _
                    ByRef CB_CollapseStateChanged As CollapseStateChanged, _
                    ByRef CB_ValueEdited As ValueEdited)
    ''' <summary>
    ''' Resets the table for a new device and must precede AddRow. When called from another thread
    ''' it runs again synchronously on the grid's thread. It clears both Rows and the grid, chooses
    ''' columns by mode, stores the callbacks, and in process data mode sets the poll interval to
    ''' 500 ms but leaves the timer off until Activate.
    ''' </summary>
    Public Sub open(ByRef pD As Device_Interface, _
                    ByVal isProcessData As Boolean, _
                    ByRef CB_ConditionChanged As ConditionChanged, _
                    ByRef CB_CollapseStateChanged As CollapseStateChanged, _
                    ByRef CB_ValueEdited As ValueEdited)
        If DGV.InvokeRequired Then
            DGV.Invoke(New dlg_open(AddressOf open), pD, isProcessData, CB_ConditionChanged, CB_CollapseStateChanged, CB_ValueEdited)
            Exit Sub
        End If
        D = pD
        vIsProcessData = isProcessData
        ' Emptied together with the grid below so the two stay index-aligned.
        ReDim Rows(-1)

        DGV.Columns("RW").Visible = Not isProcessData
        DGV.Columns("Bool").Visible = vIsProcessData
        DGV.Columns("State").Visible = Not vIsProcessData
        DGV.Rows.Clear()

        vConditionChanged = CB_ConditionChanged
        vCollapseStateChanged = CB_CollapseStateChanged
        vValueEdited = CB_ValueEdited
        If vIsProcessData Then
            TimerProcessData.Interval = 500
            TimerProcessData.Enabled = False
        End If
    End Sub


    ''' <summary>
    ''' Starts process data polling and a 1200 ms watchdog. Setting the reply counter to 0 makes
    ''' ViewPDIN and ViewPDOUT ignore replies still outstanding from an earlier cycle until the next
    ''' tick sets it to 2 again.
    ''' </summary>
    Public Sub Activate()
        Watchdog.Interval = 1200
        Watchdog.Enabled = True
        activated = True
        TimerProcessDataSema = 0
        TimerProcessData.Enabled = True

        WatchDogFlag = False

    End Sub

    ''' <summary>
    ''' Stops both timers; replies that arrive afterwards exit early because the reply counter is 0.
    ''' </summary>
    Public Sub Deactivate()
        activated = False
        TimerProcessDataSema = 0
        TimerProcessData.Enabled = False
        Watchdog.Enabled = False
    End Sub


    Private Delegate Sub dlg_AddRow(ByRef row As clsRow)
    ''' <summary>
    ''' Appends one row to Rows and one to the grid at the same index, so rows must be added in
    ''' display order after open. Headers get a light blue, read-only row with a collapse sign;
    ''' value rows get a cell chosen by access rights and value type, then their unit and, outside
    ''' process data mode, their state.
    ''' </summary>
    Public Sub AddRow(ByRef row As clsRow)

        If DGV.InvokeRequired Then
            DGV.Invoke(New dlg_AddRow(AddressOf AddRow), row)
            Exit Sub
        End If

        ' Grows the array by one, e.g. from length 3 to length 4, and the new row goes into the
        ' last slot, index 3.
        ReDim Preserve Rows(Rows.Length)
        Rows(Rows.Length - 1) = row
        Dim r As Integer = (Rows.Length - 1)
        Dim actualrow As clsRow = Rows(r)
        ' Relies on the grid having exactly Rows.Length - 1 rows before this call, so the new grid
        ' row gets index r.
        DGV.Rows.Add()

        ' fill in the object name and adjust the color of header
        If actualrow.isHeader Then
            DGV.Rows(r).Cells("HeaderName").Value = GetHeader(actualrow.HeaderName, actualrow.Level, actualrow.collapsed)
            DGV.Rows(r).DefaultCellStyle.BackColor = Color.LightBlue
            DGV.Rows(r).ReadOnly = True
            DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_LED_None
        Else
            DGV.Rows(r).Cells("HeaderName").Value = GetTab(actualrow.Level) & actualrow.HeaderName
            DGV.Rows(r).Cells("HeaderName").ToolTipText = actualrow.Description
        End If


        ' ********** RW *************
        If Not actualrow.isHeader Then
            ' Shows the access rights enum value itself in the RW cell.
            DGV.Rows(r).Cells("RW").Value = Rows(r).Value.AccessRights
        Else
            DGV.Rows(r).Cells("RW").Value = ""
        End If

        If Not actualrow.isHeader Then
            ' Only rw and wo rows get editable cells of the kind their ValueType asks for; every
            ' other right makes the whole row read-only.
            Select Case Rows(r).Value.AccessRights
                Case clsIODD.eAccessRights.rw, clsIODD.eAccessRights.wo

                    ' Inside this case the rights are rw or wo, so this sets ReadOnly to False.
                    DGV.Rows(r).Cells("Value").ReadOnly = Not (Rows(r).Value.AccessRights = clsIODD.eAccessRights.rw Or Rows(r).Value.AccessRights = clsIODD.eAccessRights.wo)
                    Select Case Rows(r).Value.ValueType
                        Case eValueType.text, eValueType.valueRangeWithEnum
                            ' Empty and read-error values show blank instead of a formatted value.
                            If actualrow.State = e_VariableState.empty Or actualrow.State = e_VariableState.read_error Then
                                DGV.Rows(r).Cells("Value").Value = ""
                            Else
                                DGV.Rows(r).Cells("Value").Value = D.Instance(actualrow.Value.index, actualrow.Value.varType).Value.InstanceItemValue(actualrow.Value.subindex).GetValueUI(actualrow.Value.DisplayFormat, actualrow.Value.Gradient, actualrow.Value.Offset)
                            End If
                            ' The output icon appears only for rw Boolean items; because And does
                            ' not short-circuit, the data type is looked up even for wo rows.
                            If Rows(r).Value.AccessRights = clsIODD.eAccessRights.rw And D.DeviceType.ProfileBody.DeviceFunction.GetSimpleDataType(actualrow.Value.varType, actualrow.Value.index, actualrow.Value.subindex).SimpleDataTypeT = clsDeviceType.eSimpleDataTypeT.BooleanT Then
                                DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_Out_Off
                            Else
                                DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_LED_None
                            End If

                        ' Replaces the Value cell with a combo box listing every SingleValue name
                        ' of the item's simple data type.
                        Case eValueType.enumeration
                            Dim ComboBox_Wert As DataGridViewComboBoxCell
                            SetValueCell(DGV.Rows(r), New DataGridViewComboBoxCell)
                            ComboBox_Wert = DGV.Rows(r).Cells("Value")
                            ComboBox_Wert.DisplayStyle = DataGridViewComboBoxDisplayStyle.DropDownButton
                            ComboBox_Wert.FlatStyle = FlatStyle.Flat
                            ComboBox_Wert.Items.Clear()
                            ' Formatted even for empty or read-error rows, so the instance item
                            ' must exist here; it is also used to find LastSelectedIndex.
                            Dim zellenwert As String = D.Instance(actualrow.Value.index, actualrow.Value.varType).Value.InstanceItemValue(actualrow.Value.subindex).GetValueUI(actualrow.Value.DisplayFormat, actualrow.Value.Gradient, actualrow.Value.Offset)
                            Dim st As clsSimpleDatatype = D.DeviceType.ProfileBody.DeviceFunction.GetSimpleDataType(actualrow.Value.varType, actualrow.Value.index, actualrow.Value.subindex)
                            'Combobox ist bestückt, mit allen enum
                            If Not IsNothing(st.SingleValue) Then
                                For i = 0 To st.SingleValue.Length - 1
                                    ComboBox_Wert.Items.Add(st.SingleValue(i).Name)
                                    ' If several names match the current value, the last one sets
                                    ' LastSelectedIndex.
                                    If zellenwert = st.SingleValue(i).Name Then
                                        Rows(r).Value.LastSelectedIndex = i
                                    End If
                                Next i
                            End If
                            If actualrow.State = e_VariableState.empty Or actualrow.State = e_VariableState.read_error Then
                                ComboBox_Wert.Value = ""
                            Else
                                ComboBox_Wert.Value = zellenwert
                            End If
                            If Rows(r).Value.AccessRights = clsIODD.eAccessRights.rw And D.DeviceType.ProfileBody.DeviceFunction.GetSimpleDataType(actualrow.Value.varType, actualrow.Value.index, actualrow.Value.subindex).SimpleDataTypeT = clsDeviceType.eSimpleDataTypeT.BooleanT Then
                                DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_Out_Off
                            Else
                                DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_LED_None
                            End If

                        ' The caption is the name of the SingleValue whose Value equals
                        ' ButtonValue; with no match the button keeps no caption.
                        Case eValueType.button
                            SetValueCell(DGV.Rows(r), New DataGridViewButtonCell)
                            Dim Button_Wert As DataGridViewButtonCell
                            Button_Wert = DGV.Rows(r).Cells("Value")
                            Dim st As clsSimpleDatatype = D.DeviceType.ProfileBody.DeviceFunction.GetSimpleDataType(actualrow.Value.varType, actualrow.Value.index, actualrow.Value.subindex)
                            'Button ist bestückt, mit allen enum
                            If Not IsNothing(st.SingleValue) Then
                                For i = 0 To st.SingleValue.Length - 1
                                    If st.SingleValue(i).Value = Rows(r).Value.ButtonValue Then
                                        Button_Wert.Value = st.SingleValue(i).Name
                                    End If
                                Next i
                            End If
                    End Select
                ' Read-only rows: outside process data mode they show the stored value; in process
                ' data mode the value stays blank until the poll fills it, and Boolean items start
                ' with the off icon.
                Case Else
                    DGV.Rows(r).ReadOnly = True
                    DGV.Rows(r).Cells("Value").ReadOnly = True
                    If Not vIsProcessData Then
                        If actualrow.State = e_VariableState.empty Or actualrow.State = e_VariableState.read_error Then
                            DGV.Rows(r).Cells("Value").Value = ""
                        Else
                            DGV.Rows(r).Cells("Value").Value = D.Instance(actualrow.Value.index, actualrow.Value.varType).Value.InstanceItemValue(actualrow.Value.subindex).GetValueUI(actualrow.Value.DisplayFormat, actualrow.Value.Gradient, actualrow.Value.Offset)
                        End If
                    Else
                        DGV.Rows(r).Cells("Value").Value = ""
                        If D.DeviceType.ProfileBody.DeviceFunction.GetSimpleDataType(actualrow.Value.varType, actualrow.Value.index, actualrow.Value.subindex).SimpleDataTypeT = clsDeviceType.eSimpleDataTypeT.BooleanT Then
                            DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_LED_Off
                        Else
                            DGV.Rows(r).Cells("Bool").Value = My.Resources.SIO_LED_None
                        End If
                    End If
            End Select

            ' The State column is hidden in process data mode, so the state is only drawn
            ' otherwise.
            If Not vIsProcessData Then
                ShowState(r)
            End If
            DGV.Rows(r).Cells("Unit").Value = Rows(r).Value.Unit
        End If
        actualrow = Nothing

    End Sub
    ''' <summary>
    ''' Re-runs visibility from the first row, so header conditions are checked again against
    ''' current variable values.
    ''' </summary>
    Public Sub RefreshConditions()
        ShowRows(0)
    End Sub

    ''' <summary>
    ''' Re-formats every text, enumeration and value-range row from its instance item and redraws
    ''' its state, then re-checks conditions, since the new values may change which headers pass.
    ''' </summary>
    Public Sub RefreshValues()
        For row = 0 To Rows.Length - 1
            If Not IsNothing(Rows(row).Value) Then
                If Not Rows(row).isHeader And Rows(row).Value.ValueType <> eValueType.button And (Rows(row).Value.ValueType = eValueType.text Or Rows(row).Value.ValueType = eValueType.enumeration Or Rows(row).Value.ValueType = eValueType.valueRangeWithEnum) Then
                    If Rows(row).State = e_VariableState.empty Or Rows(row).State = e_VariableState.read_error Then
                        DGV.Rows(row).Cells("Value").Value = ""
                    ElseIf DGV.Rows.Count > 0 Then
                        DGV.Rows(row).Cells("Value").Value = D.Instance(Rows(row).Value.index, Rows(row).Value.varType).Value.InstanceItemValue(Rows(row).Value.subindex).GetValueUI(Rows(row).Value.DisplayFormat, Rows(row).Value.Gradient, Rows(row).Value.Offset)
                    End If
                    ShowState(row)
                End If
            End If
        Next row
        RefreshConditions()
    End Sub

    ''' <summary>
    ''' Builds a header label from indent, sign and name; e.g. level 1, collapsed, "Params" gives 8
    ''' spaces, then "[ + ]  Params".
    ''' </summary>
    Private Function GetHeader(ByVal Name As String, ByVal Level As Integer, ByVal collapsed As Boolean) As String

        Dim Sign As String = "[ - ]  "
        If collapsed Then
            Sign = "[ + ]  "
        End If
        Return Mid("                                                ", 1, TabFactor * Level) & Sign & Name
    End Function

    ' Mono inserts a cell set into a row instead of replacing the old one, which shifts the cells
    ' after it; the cell pushed aside is removed.
    Private Sub SetValueCell(ByVal Row As DataGridViewRow, ByVal Cell As DataGridViewCell)
        Row.Cells("Value") = Cell
        ' When the replacement did not push a cell aside, the count equals the column count and
        ' nothing is removed.
        If Row.Cells.Count > DGV.Columns.Count Then Row.Cells.RemoveAt(Cell.ColumnIndex + 1)
    End Sub

    ''' <summary>
    ''' Indent used for value rows; level 0 gives an empty string and level 3 gives 24 spaces.
    ''' </summary>
    Private Function GetTab(ByVal Level As Integer) As String
        Return Mid("                                                ", 1, TabFactor * Level)
    End Function


    ''' <summary>
    ''' Draws a row's state as a letter, background colour and tooltip: green d, yellow c, blank for
    ''' database, i, e, red r and w with the error text as tooltip, and red x for any other state.
    ''' </summary>
    Private Sub ShowState(ByVal r As Integer)
        Select Case Rows(r).State
            Case e_VariableState.synchronized_with_device
                DGV.Rows(r).Cells("State").Value = "d"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.LightGreen
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState_d", "synchonized with device")
            Case e_VariableState.changed
                DGV.Rows(r).Cells("State").Value = "c"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.Yellow
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState_c", "changed, edited")
            Case e_VariableState.data_base
                DGV.Rows(r).Cells("State").Value = ""
                DGV.Rows(r).Cells("State").Style.BackColor = Color.White
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState__", "data base")
            Case e_VariableState.initial
                DGV.Rows(r).Cells("State").Value = "i"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.White
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState_i", "initial")
            Case e_VariableState.empty
                DGV.Rows(r).Cells("State").Value = "e"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.White
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState_e", "empty, no value")
            Case e_VariableState.read_error
                DGV.Rows(r).Cells("State").Value = "r"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.Red
                DGV.Rows(r).Cells("State").ToolTipText = Rows(r).Err()
            Case e_VariableState.write_error
                DGV.Rows(r).Cells("State").Value = "w"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.Red
                DGV.Rows(r).Cells("State").ToolTipText = Rows(r).Err()
            Case Else
                DGV.Rows(r).Cells("State").Value = "x"
                DGV.Rows(r).Cells("State").Style.BackColor = Color.Red
                DGV.Rows(r).Cells("State").ToolTipText = msg("VarState_x", "unexpected error")
        End Select
    End Sub

    ''' <summary>
    ''' Attached to combo box editing controls in DGV_EditingControlShowing; having no body, a
    ''' selection takes effect only when the edit ends in DGV_CellEndEdit.
    ''' </summary>
    Private Sub ComboBox_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub DGV_CellLeave(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellLeave
        ' Under Windows CellLeave is raised before CellEndEdit. So the text a combo box shows is
        ' kept here, including text typed into a DropDown-style box that is not in its Items.
        ' DGV_CellEndEdit then uses it instead of the committed cell value.
        DGV_Cell_Left = New Point(e.ColumnIndex, e.RowIndex)
        ' The check is on the exact type, and EditedFormattedValue gives the text shown in the
        ' editor even before it is committed.
        If DGV.Rows(e.RowIndex).Cells(e.ColumnIndex).GetType Is GetType(DataGridViewComboBoxCell) Then
            DGV_Cell_Value = DGV.Rows(e.RowIndex).Cells(e.ColumnIndex).EditedFormattedValue.ToString
            DGV_Cell_CB_Flag = True
        Else : DGV_Cell_CB_Flag = False
        End If
    End Sub

    ''' <summary>
    ''' Main edit path. It takes the committed value, or the captured combo text, parses it into the
    ''' instance item with PutValueUI, and on success shows the re-formatted value, raises
    ''' ValueEdited and writes: ISDU through WriteChanged when the write mode is onChangedValue,
    ''' process data outputs always. On a parse error the previous value is shown again. A delayed
    ''' condition update is started last. Headers are read-only, so r is always a value row here.
    ''' </summary>
    Private Sub DGV_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV.CellEndEdit

        Dim r As Integer = e.RowIndex

        Dim CellValue As String = ""
        Dim rErr = ""
        CellValue = ""
        ' Stores the value back as a plain string, so later reads of the cell get text whatever
        ' the editor committed.
        If Not IsNothing(DGV.Rows(r).Cells("Value").Value) Then
            CellValue = DGV.Rows(r).Cells("Value").Value.ToString
            DGV.Rows(r).Cells("Value").Value = CellValue
        End If


        ' For combo box cells the text captured in DGV_CellLeave replaces the cell value. Under Mono
        ' CellEndEdit comes before the cell's own CellLeave, so the text is taken here then. A kept
        ' text is used once.
        If DGV_Cell_Left <> New Point(e.ColumnIndex, r) Then DGV_CellLeave(sender, e)
        ' Cleared so that a later end of edit on this same cell, without leaving it in between,
        ' captures the text again instead of treating this capture as current.
        DGV_Cell_Left = New Point(-1, -1)
        If DGV_Cell_CB_Flag Then
            CellValue = DGV_Cell_Value
        End If

        ' change data
        Dim err As Datatype_Interface.eUIInputError = D.Instance(Rows(r).Value.index, Rows(r).Value.varType).Value.InstanceItemValue(Rows(r).Value.subindex).PutValueUI(CellValue, rErr, Rows(r).Value.DisplayFormat, Rows(r).Value.Gradient, Rows(r).Value.Offset)
        If err = Datatype_Interface.eUIInputError.NoErr Then

            ' Read back in formatted form so the cell shows the value as the instance now holds
            ' it, not as typed.
            Dim NewValue As String = D.Instance(Rows(r).Value.index, Rows(r).Value.varType).Value.InstanceItemValue(Rows(r).Value.subindex).GetValueUI(Rows(r).Value.DisplayFormat, Rows(r).Value.Gradient, Rows(r).Value.Offset)

            ' A combo cell whose value is missing from its Items raises DataError, so a typed
            ' value is added to the list before being shown.
            If DGV_Cell_CB_Flag Then
                Dim ComboBox_Wert As DataGridViewComboBoxCell
                ComboBox_Wert = DGV.Rows(r).Cells("Value")
                ComboBox_Wert.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
                ComboBox_Wert.FlatStyle = FlatStyle.Flat
                ComboBox_Wert.AutoComplete = False
                Dim cbi As Boolean = False
                For Each item In ComboBox_Wert.Items
                    If item.ToString = NewValue Then
                        cbi = True
                    End If
                Next
                If cbi = False Then
                    ComboBox_Wert.Items.Add(NewValue)
                End If
                DGV_Cell_CB_Flag = False
            End If

            ' Display new value
            DGV.Rows(r).Cells("Value").Value = NewValue

            'show the State of the Variable: 
            If Rows(r).Value.varType = clsDeviceType.eVarType.ISDU Then ShowState(r)
            ' Raised for every accepted edit, before any write is tried.
            If Not IsNothing(vValueEdited) Then vValueEdited.Invoke()

            ' Write data
            If D.WriteMode = Device_Interface.eWriteMode.onChangedValue Or Rows(r).Value.varType = clsDeviceType.eVarType.PD_out Then
                Dim Data() As Byte = Nothing

                Select Case Rows(r).Value.varType
                    Case clsDeviceType.eVarType.ISDU
                        If WrongDevice Then
                            MsgBox(msg("WrongDevice1", "Wrong device. Data can't be written."), vbExclamation, cTitel)
                        Else
                            ' The returned code picks the message; on success and on a partial
                            ' check failure, ValueEdited is raised again and the state redrawn
                            ' only when a callback exists.
                            Select Case D.WriteChanged()
                                Case clsUpDownload.eErr.NoConnectedDevice
                                    MsgBox(msg("NoConnection", "No connection is available to the device. Data can't be written."), vbExclamation, cTitel)
                                Case clsUpDownload.eErr.NoChangedValue
                                    MsgBox(msg("NoChangedValues", "no changed values to write"), vbInformation, cTitel)
                                Case clsUpDownload.eErr.NoErr
                                    'Start Timer for continious update of condition dependent variables
                                    If (isConditionVar(Rows(r).Value.index, Rows(r).Value.subindex) Or D.VariableInstance(Rows(r).Value.index).varType.modifiesOtherVariables) AndAlso Not IsNothing(vConditionChanged) Then
                                        TimerConti_Enable = True
                                        TimerConti_Index = Rows(r).Value.index
                                        TimerConti_Subindex = Rows(r).Value.subindex
                                    End If
                                    If Not IsNothing(vValueEdited) Then
                                        vValueEdited.Invoke()
                                        ShowState(r)
                                    End If
                                Case clsUpDownload.eErr.PartlyWriteCheckFailed
                                    ' Calls D.Upload before reporting, so the table refreshes from
                                    ' what that call leaves in the instances.
                                    D.Upload()
                                    If Not IsNothing(vValueEdited) Then
                                        vValueEdited.Invoke()
                                        ShowState(r)
                                    End If
                                Case clsUpDownload.eErr.BlockParWriteFailed, clsUpDownload.eErr.BlockParReadFailed, clsUpDownload.eErr.VendorNameFailed
                                    MsgBox(msg("BlockParameterizationFailed2", "Block parameterization transfer failed."), vbInformation, cTitel)
                            End Select
                        End If
                    Case clsDeviceType.eVarType.PD_out
                        ' An output write needs communication up, the right device and bit 0 of
                        ' MasterConfigStatus clear; otherwise the edit stays only in the instance.
                        If ParComm() And WrongDevice = False And (D.MyMaster.MasterConfigStatus And 1) = 0 Then
                            ' Cleared in DGV_CellEndEdit1 when the write is confirmed. Until then
                            ' the poll skips reading the outputs.
                            PDOutWriteRunning = True
                            ' The whole output instance is sent, not only the edited item.
                            Data = D.Instance(Rows(r).Value.index, Rows(r).Value.varType).Value.GetInstanceBytes
                            D.DCI.IOL_WriteProcessDataOutputsReq(Data, AddressOf DGV_CellEndEdit1)
                        End If
                End Select
            End If
        Else
            ' Error codes other than these two show no message but still restore the previous
            ' value below.
            Select Case err
                Case Datatype_Interface.eUIInputError.SystemNoDatatypeInterface
                    MsgBox(msg("SystemNoDatatypeInterface", "System Error: No Datatype Interface"), vbCritical, cTitel)
                Case Datatype_Interface.eUIInputError.InputValueNotValid
                    MsgBox(msg("InputValueNotValid", "input value is not valid"), vbCritical, cTitel)
            End Select
            ' Display previous value
            DGV.Rows(r).Cells("Value").Value = D.Instance(Rows(r).Value.index, Rows(r).Value.varType).Value.InstanceItemValue(Rows(r).Value.subindex).GetValueUI(Rows(r).Value.DisplayFormat, Rows(r).Value.Gradient, Rows(r).Value.Offset)
            'show the State of the Variable: 

            If Rows(r).Value.varType = clsDeviceType.eVarType.ISDU Then ShowState(r)
        End If

        ' Started here, after all writes and callbacks of this edit have run.
        If TimerConti_Enable = True Then TimerConti.Enabled = True


    End Sub

    ''' <summary>
    ''' One-shot: it disables itself and clears the request before raising ConditionChanged with
    ''' isCommand False for the stored variable.
    ''' </summary>
    Private Sub TimerConti_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerConti.Tick
        TimerConti.Enabled = False
        TimerConti_Enable = False
        vConditionChanged.Invoke(TimerConti_Index, TimerConti_Subindex, False)
    End Sub


    ''' <summary>
    ''' True when a communication interface exists and reports COMREADY or ESTABCOM; AndAlso keeps
    ''' the state query from running on Nothing.
    ''' </summary>
    Private Function ParComm() As Boolean
        If Not (IsNothing(D.DCI)) AndAlso (D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.COMREADY Or D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.ESTABCOM) Then
            Return (True)
        Else
            Return (False)
        End If
    End Function

    ''' <summary>
    ''' True when any menu reference or process data entry has a condition on this variable's id and
    ''' subindex; the first match ends the search.
    ''' </summary>
    Private Function isConditionVar(ByVal index As Integer, ByVal subindex As Integer) As Boolean
        'Test auf Condition Variable
        If Not IsNothing(D.DeviceType.ProfileBody.DeviceFunction.UserInterface.MenuCollection) Then
            For i = 0 To D.DeviceType.ProfileBody.DeviceFunction.UserInterface.MenuCollection.Length - 1
                Dim menu As clsMenu = D.DeviceType.ProfileBody.DeviceFunction.UserInterface.MenuCollection(i)
                If Not IsNothing(menu.UIRef) Then
                    For k = 0 To menu.UIRef.Length - 1
                        ' Matches the condition's variableId against the id of the variable at
                        ' this index.
                        If menu.UIRef(k).Condition.variableId = D.VariableInstance(index).varType.id Then
                            If menu.UIRef(k).Condition.subindex = subindex Then
                                ' ConditionChanged
                                Return (True)
                            End If
                        End If
                    Next k
                End If
                menu = Nothing
            Next i

        End If
        If Not IsNothing(D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection) Then
            For i = 0 To D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection.Length - 1
                Dim PD As clsProcessData = D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(i)
                If PD.Condition.variableId = D.VariableInstance(index).varType.id Then
                    If PD.Condition.subindex = subindex Then
                        Return (True)
                    End If
                End If
                PD = Nothing
            Next i

        End If
        Return (False)
    End Function

    ' for Write Mode for the data class
    Private Sub DGV_CellEndEdit1(ByVal Port As UInt32, ByRef err As CI.eError)
        PDOutWriteRunning = False
    End Sub

    ''' <summary>
    ''' Handles single clicks: column 0 on a header toggles collapse, column 4 reads the variable
    ''' from the device, column 2 on a button row sends its command, and in process data mode the
    ''' Bool column toggles a Boolean output. RowIndex is -1 for column header clicks, which every
    ''' branch excludes.
    ''' </summary>
    Private Sub DGV_CellMouseClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGV.CellMouseClick

        Dim Data() As Byte
        ' Kept for CellMouseClick1, which gets no row index of its own.
        cbRowIndex = e.RowIndex

        If e.ColumnIndex = 0 And e.RowIndex >= 0 Then
            If Rows(e.RowIndex).isHeader Then
                ' After toggling, visibility is recomputed only from this header down, since rows
                ' above it are not affected.
                Rows(e.RowIndex).collapsed = Not Rows(e.RowIndex).collapsed
                If Not IsNothing(vCollapseStateChanged) Then
                    vCollapseStateChanged.Invoke()
                End If
                ShowRows(e.RowIndex)
            End If
        End If

        If e.ColumnIndex = 4 And e.RowIndex >= 0 And e.Button = MouseButtons.Left Then
            ReadVariableFromRow(e.RowIndex)
        End If

        If e.ColumnIndex = 2 And e.RowIndex >= 0 And e.Button = MouseButtons.Left Then
            If Not vIsProcessData Then
                If Not IsNothing(Rows(e.RowIndex).Value) Then
                    If Not Rows(e.RowIndex).isHeader And Rows(e.RowIndex).Value.ValueType = eValueType.button Then
                        ' Same connection test as ParComm.
                        If Not IsNothing(D.DCI) AndAlso (D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.COMREADY Or D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.ESTABCOM) Then
                            ' Puts ButtonValue into the instance item and writes that item's bytes
                            ' to the device at the row's index and subindex.
                            D.VariableInstance(Rows(e.RowIndex).Value.index).Value.InstanceItemValue(Rows(e.RowIndex).Value.subindex).Value = Rows(e.RowIndex).Value.ButtonValue
                            Data = D.VariableInstance(Rows(e.RowIndex).Value.index).Value.InstanceItemValue(Rows(e.RowIndex).Value.subindex).GetBytes()
                            ' Cleared before the request so only this write's confirmation can set
                            ' it.
                            sync = False
                            D.DCI.IOL_WriteReq(Rows(e.RowIndex).Value.index, Rows(e.RowIndex).Value.subindex, Data, AddressOf CellMouseClick1)
                            'Proof if Sync has completed
                            For sinchro = 0 To 100
                                Application.DoEvents()
                                Threading.Thread.Sleep(50)
                                If sync = True Then
                                    Exit For
                                End If
                            Next
                            If sync = False Then Exit Sub

                            If D.VariableInstance(Rows(e.RowIndex).Value.index).varType.modifiesOtherVariables = True Then
                                If Not IsNothing(vConditionChanged) Then
                                    ' Waits 1000 ms when the index is 2, the subindex is 0 or
                                    ' ButtonValue is "130", else 200 ms; e.g. index 2, subindex 1
                                    ' waits 1000 ms because any one test is enough.
                                    If Rows(e.RowIndex).Value.index = 2 Or Rows(e.RowIndex).Value.subindex = 0 Or Rows(e.RowIndex).Value.ButtonValue = "130" Then
                                        Threading.Thread.Sleep(1000)
                                    Else : Threading.Thread.Sleep(200)
                                    End If
                                    vConditionChanged.Invoke(Rows(e.RowIndex).Value.index, Rows(e.RowIndex).Value.subindex, True)
                                End If
                            End If
                            ' Ends the handler here, so a button click never reaches the output
                            ' toggle below.
                            Exit Sub
                        Else
                            MsgBox(msg("NoCommand", "Can't send command. Device is not connected."), vbExclamation, cTitel)
                        End If
                    End If
                End If
            End If
        End If

        ' Toggles a Boolean output item: "true" or "1" becomes "false", "false" or "0" becomes
        ' "true", and the whole output image is written; any other stored text leaves it
        ' unchanged.
        If ParComm() And WrongDevice = False And (D.MyMaster.MasterConfigStatus And 1) = 0 Then     'WriteProcessDataOutputsReq
            If vIsProcessData And e.ColumnIndex = DGV.Columns("Bool").Index And e.RowIndex >= 0 Then
                If Not IsNothing(Rows(e.RowIndex).Value) Then
                    If Rows(e.RowIndex).Value.varType = clsDeviceType.eVarType.PD_out Then
                        If Rows(e.RowIndex).Value.IsBoolean Then

                            Dim ReadValue As String
                            ReadValue = D.ProcessDataOutputInstance.Value.InstanceItemValue(Rows(e.RowIndex).Value.subindex).Value
                            Select Case ReadValue
                                Case "true", "1"
                                    D.ProcessDataOutputInstance.Value.InstanceItemValue(Rows(e.RowIndex).Value.subindex).Value = "false"

                                    Data = D.ProcessDataOutputInstance.Value.GetInstanceBytes
                                    D.DCI.IOL_WriteProcessDataOutputsReq(Data, AddressOf DGV_CellMouseDoubleClick1)
                                Case "false", "0"
                                    D.ProcessDataOutputInstance.Value.InstanceItemValue(Rows(e.RowIndex).Value.subindex).Value = "true"

                                    Data = D.ProcessDataOutputInstance.Value.GetInstanceBytes
                                    D.DCI.IOL_WriteProcessDataOutputsReq(Data, AddressOf DGV_CellMouseDoubleClick1)
                            End Select
                        End If
                    End If
                End If
            End If

        End If

    End Sub

    ''' <summary>
    ''' Confirmation of a button command write. The error code is stored on the item and the state
    ''' redrawn for the most recently clicked row. sync is set unless the code is nonzero and a
    ''' ValueEdited callback exists, in which case the waiting loop runs out.
    ''' </summary>
    Private Sub CellMouseClick1(ByVal Port As UInt32, ByVal Index As Integer, ByVal subindex As Integer, ByRef IOL_ErrorCode As UInt16, ByRef err As CI.eError)

        D.VariableInstance(Index).Value.InstanceItemValue(subindex).PutState(IOL_ErrorCode)
        ShowState(cbRowIndex)
        If IOL_ErrorCode <> 0 AndAlso Not IsNothing(vValueEdited) Then
            vValueEdited.Invoke()
        Else
            sync = True
        End If

    End Sub

    ''' <summary>
    ''' Reads one variable from the device, outside process data mode, for non-button rows;
    ''' enumeration and value-range rows only when their cell is not being edited. When connected
    ''' and the variable is found and not write-only, a read is sent whose reply goes to
    ''' DGV_CellClick1. Otherwise the stored value and state are shown at once.
    ''' </summary>
    Private Sub ReadVariableFromRow(ByVal row As Integer)

        If Not vIsProcessData Then
            If Not IsNothing(Rows(row).Value) Then
                If Not Rows(row).isHeader And Rows(row).Value.ValueType <> eValueType.button Then
                    If (Rows(row).Value.ValueType = eValueType.text) Or (Rows(row).Value.ValueType = eValueType.enumeration And Not (DGV.Rows(row).Cells("Value").IsInEditMode)) Or _
                        (Rows(row).Value.ValueType = eValueType.valueRangeWithEnum And Not (DGV.Rows(row).Cells("Value").IsInEditMode)) Then
                        If Not IsNothing(D.DCI) AndAlso (D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.COMREADY Or D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.ESTABCOM) Then
                            'ACCESS-RIGHTS
                            Dim variable As clsVariable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Rows(row).Value.VariableId)
                            ' Simple types use the variable's own rights; record types use the
                            ' access restriction of the record item at this subindex.
                            Dim rights As clsIODD.eAccessRights
                            If Not IsNothing(variable) Then
                                If variable.Datatype.ComplexDataTypeT = clsDeviceType.eComplexDataType.SimpleDT Then
                                    rights = variable.accessRights
                                Else
                                    rights = D.DeviceType.ProfileBody.DeviceFunction.GetRecordItem(Rows(row).Value.VariableId, Rows(row).Value.subindex).accessRightRestriction
                                End If

                                If rights <> clsIODD.eAccessRights.wo Then
                                    If D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Rows(row).Value.VariableId).Datatype.subindexAccessSupported Then
                                        ' When the data type does not support subindex access, the
                                        ' whole variable is read with subindex 0 and
                                        ' DGV_CellClick1 updates all its rows.
                                        D.DCI.IOL_ReadReq(Rows(row).Value.index, Rows(row).Value.subindex, AddressOf DGV_CellClick1)
                                    Else
                                        D.DCI.IOL_ReadReq(Rows(row).Value.index, 0, AddressOf DGV_CellClick1)
                                    End If
                                    ' The display is updated later by DGV_CellClick1, so the
                                    ' stored value is not shown here.
                                    Exit Sub
                                End If
                            End If
                        End If

                        If Not IsNothing(D.Instance(Rows(row).Value.index, Rows(row).Value.varType).Value.InstanceItemValue(Rows(row).Value.subindex)) Then ' when the variable is actived in treeview
                            DGV.Rows(row).Cells("Value").Value = D.Instance(Rows(row).Value.index, Rows(row).Value.varType).Value.InstanceItemValue(Rows(row).Value.subindex).GetValueUI(Rows(row).Value.DisplayFormat, Rows(row).Value.Gradient, Rows(row).Value.Offset)
                        End If
                        ShowState(row)
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reply to a variable read. On a device error, subindex 0 marks the whole instance as read
    ''' error, while other subindexes clear the item, set read_error and keep the code. On success
    ''' the bytes go into the whole instance or into the item. Every row of that variable is then
    ''' redrawn, and ConditionChanged is raised for condition variables.
    ''' </summary>
    Private Sub DGV_CellClick1(ByVal Port As UInt32, ByVal Index As Integer, ByVal subindex As Integer, ByRef data() As Byte, ByRef IOL_ErrorCode As UInt16, ByRef err As CI.eError)
        If IOL_ErrorCode <> 0 Then
            If subindex = 0 Then
                D.VariableInstance(Index).Value.PutInstanceReadError(IOL_ErrorCode)
            Else
                D.VariableInstance(Index).Value.InstanceItemValue(subindex).Value = Nothing
                D.VariableInstance(Index).Value.InstanceItemValue(subindex).State = e_VariableState.read_error
                D.VariableInstance(Index).Value.InstanceItemValue(subindex).Err = IOL_ErrorCode
            End If
        Else
            ' put the read data to the data base
            Dim RErr As Datatype_Interface.eDataReadError

            ' Subindex 0 means the whole variable was read, so the bytes fill the whole instance;
            ' the returned read error is not acted on.
            If subindex = 0 Then RErr = D.VariableInstance(Index).Value.PutInstanceBytes(data) Else RErr = D.VariableInstance(Index).Value.InstanceItemValue(subindex).PutBytes(data)
            If RErr <> Datatype_Interface.eDataReadError.NoErr Then
                ' Error
            End If
        End If
        ' Display - Update all to this index - subindex
        For i = 0 To Rows.Length - 1
            If Not Rows(i).isHeader Then
                ' A reply for index 40, subindex 0 refreshes the rows 40/1, 40/2 and so on; a
                ' reply for subindex 3 refreshes only 40/3.
                If Rows(i).Value.index = Index And (Rows(i).Value.subindex = subindex Or subindex = 0) Then
                    If Not IsNothing(D.VariableInstance(Rows(i).Value.index).Value.InstanceItemValue(Rows(i).Value.subindex)) Then ' when the variable is actived in treeview
                        Dim zellenwert As String = D.VariableInstance(Rows(i).Value.index).Value.InstanceItemValue(Rows(i).Value.subindex).GetValueUI(Rows(i).Value.DisplayFormat, Rows(i).Value.Gradient, Rows(i).Value.Offset)
                        DGV.Rows(i).Cells("Value").Value = zellenwert
                    End If
                    ShowState(i)
                    Dim v As clsVariable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Rows(i).Value.VariableId)
                    If Not IsNothing(v) AndAlso v.IsCondition Then
                        ' Raised once per matching row, so reading a whole record can raise it
                        ' several times.
                        If Not IsNothing(vConditionChanged) Then vConditionChanged.Invoke(Rows(i).Value.index, Rows(i).Value.subindex, False)
                    End If
                End If
            End If
        Next

    End Sub

    ' confirmation of IOL_WriteProcessDataOutputs.Req
    Private Sub DGV_CellMouseDoubleClick1(ByVal Port As UInt32, ByRef err As CI.eError)
        If err Then
        End If
    End Sub

    Private Delegate Sub D_ShowRows(ByVal RowIndex As Integer)

    Private ShowRowsBusy As Boolean = False
    ''' <summary>
    ''' Recomputes visibility from RowIndex to the end. The comparison of a header condition goes by
    ''' the variable's current text: "true" passes unless the condition value is "0" or "false",
    ''' "false" passes only for "false" or "0", and any other text must equal the condition value.
    ''' E.g. a variable holding "3" with condition "3" passes, and one holding "false" with
    ''' condition "1" fails.
    ''' </summary>
    Private Sub ShowRows(ByVal RowIndex As Integer)
        If DGV.InvokeRequired Then
            DGV.Invoke(New D_ShowRows(AddressOf ShowRows), RowIndex)
            Exit Sub
        End If

        If ShowRowsBusy Then
        End If
        ShowRowsBusy = True

        ' CollapseLevel is True while under a collapsed header, CollapseAt is that header's level.
        ' LevelMax is the level of a header whose condition failed, with 255 meaning none. It hides
        ' every deeper row until a header at that level or above appears.
        Dim CollapseLevel As Boolean = False
        Dim CollapseAt As Integer = 255
        Dim LevelMax As Integer = 255
        If Rows.Length > 0 And DGV.Rows.Count > 0 Then
            CollapseLevel = False
            LevelMax = 255
            For row = RowIndex To Rows.Length - 1
                ' Each row starts visible and is hidden below when a collapse or a failed
                ' condition applies.
                DGV.Rows(row).Visible = True
                If Rows(row).isHeader Then
                    ' A header deeper than the start row is hidden by a collapsed ancestor and
                    ' adds its own collapsed flag for the rows below it. A header at the collapsed
                    ' one's level or above ends that group.
                    If Rows(row).Level > Rows(RowIndex).Level Then
                        If CollapseLevel And Rows(row).Level <= CollapseAt Then CollapseLevel = False
                        DGV.Rows(row).Visible = Not CollapseLevel
                        If Not CollapseLevel And Rows(row).collapsed Then CollapseAt = Rows(row).Level
                        CollapseLevel = CollapseLevel Or Rows(row).collapsed
                    Else
                        ' A header at or above the start level starts a new group with its own
                        ' collapsed flag.
                        CollapseLevel = Rows(row).collapsed
                        CollapseAt = Rows(row).Level
                    End If

                    ' A header at or above the level of the failed one ends the hiding; deeper
                    ' headers stay hidden.
                    If Rows(row).Level <= LevelMax Then
                        LevelMax = 255
                    Else
                        DGV.Rows(row).Visible = False
                    End If

                    ' Only visible headers get their sign redrawn and their condition tested, so a
                    ' hidden header cannot start a new hiding level.
                    If DGV.Rows(row).Visible Then
                        DGV.Rows(row).Cells("HeaderName").Value = GetHeader(Rows(row).HeaderName, Rows(row).Level, Rows(row).collapsed)
                        'Condition
                        Dim Condition_OK As Boolean = True
                        If Rows(row).condition.variableId <> "" Then

                            ' The condition's variable is found by id, its index locates the
                            ' instance, and the condition's subindex the item whose text is
                            ' compared.
                            Dim v As clsVariable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Rows(row).condition.variableId)
                            Dim CV As String = D.VariableInstance(v.index).Value.InstanceItemValue(Rows(row).condition.subindex).Value
                            Condition_OK = True
                            Select Case CV
                                Case "true"
                                    If Rows(row).condition.value = "0" Or Rows(row).condition.value = "false" Then
                                        Condition_OK = False
                                    End If
                                Case "false"
                                    If Rows(row).condition.value <> "false" And Rows(row).condition.value <> "0" Then
                                        Condition_OK = False
                                    End If
                                Case Else
                                    If Not (CV = Rows(row).condition.value) Then
                                        Condition_OK = False
                                    End If
                            End Select

                            If Not Condition_OK Then
                                ' Deeper rows are hidden from here until a header at this level or
                                ' above resets LevelMax to 255.
                                LevelMax = Rows(row).Level
                                DGV.Rows(row).Visible = False
                            End If
                        End If

                    End If
                Else

                    ' A value row at or above the start level is outside any collapsed group below
                    ' it, so collapse ends.
                    If Rows(row).Level <= Rows(RowIndex).Level Then 'Level Header 
                        DGV.Rows(row).Visible = True
                        CollapseLevel = False
                    End If

                    Try
                        ' Exceptions from setting visibility are caught and ignored, leaving the
                        ' row as it was.
                        DGV.Rows(row).Visible = (Not CollapseLevel) And (LevelMax = 255)
                    Catch ex As Exception
                        ShowRowsBusy = ShowRowsBusy ' just for an breakpoint-jump
                    End Try

                End If
            Next
        End If
        ShowRowsBusy = False

    End Sub

    ''' <summary>
    ''' Restores collapse flags from row indices, as returned by GetCollapsedRows: first all rows
    ''' are expanded, then every listed index below the row count is collapsed, and visibility is
    ''' recomputed. With Nothing, all flags are cleared and ShowRows is not called.
    ''' </summary>
    Public Sub PutCollapsedRows(ByRef CollapsedRows() As Integer)

        ' First expand all rows
        For r = 0 To Rows.Length - 1
            Rows(r).collapsed = False
        Next
        If IsNothing(CollapsedRows) Then Exit Sub
        ' 2nd Collapse necessary rows
        For r = 0 To CollapsedRows.Length - 1
            If Val(CollapsedRows(r)) < Rows.Length Then
                Rows(CollapsedRows(r)).collapsed = True
            End If
        Next

        ShowRows(0)

    End Sub

    ''' <summary>
    ''' Returns the indices of collapsed rows in ascending order, e.g. {2, 5} when rows 2 and 5 are
    ''' collapsed, or an empty array when none are.
    ''' </summary>
    Public Function GetCollapsedRows() As Integer()
        Dim ListOfCollapsedRows(-1) As Integer
        For r = 0 To Rows.Length - 1
            If Rows(r).collapsed Then
                ReDim Preserve ListOfCollapsedRows(ListOfCollapsedRows.Length)
                ListOfCollapsedRows(ListOfCollapsedRows.Length - 1) = r

            End If
        Next
        Return ListOfCollapsedRows
    End Function
#Region "Avoiding searches for tooltips every time Mouse moves"
    ''' <summary>
    ''' Handling the event keeps the grid from showing its default error dialog, e.g. for a combo
    ''' value missing from its Items.
    ''' </summary>
    Private Sub DGV_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGV.DataError
        e.Cancel = True
    End Sub
#End Region

#Region "Editing specific column behaviors"
    Private ComboboxHandlerInitialized As Boolean = False
    ''' <summary>
    ''' Configures combo box editors when they appear. For text cells the editing control is not a
    ''' ComboBox, so the CType throws and the Catch lets the edit go on unchanged.
    ''' </summary>
    Private Sub DGV_EditingControlShowing(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewEditingControlShowingEventArgs) Handles DGV.EditingControlShowing
        'register to ComboBox events. Since the editing control can be reused, we need to
        'deregister old event first 
        Try
            Dim cb As ComboBox = CType(e.Control, ComboBox)
            If Not cb Is Nothing Then
                ' The editing control can be reused, so removing first keeps the handler from
                ' being attached more than once.
                RemoveHandler cb.SelectedIndexChanged, AddressOf Me.ComboBox_SelectedIndexChanged
                AddHandler cb.SelectedIndexChanged, AddressOf Me.ComboBox_SelectedIndexChanged

                ' The editing control belongs to the current cell, whether the edit was started by a
                ' click or by a keystroke.
                If Rows(DGV.CurrentCell.RowIndex).Value.ValueType = eValueType.valueRangeWithEnum Then 'If CB contains ValueBased Enums allow editing
                    ' DropDown style allows typing values outside the list; DGV_CellLeave captures
                    ' such text for DGV_CellEndEdit.
                    cb.DropDownStyle = ComboBoxStyle.DropDown
                End If
                ComboboxHandlerInitialized = True
            End If

        Catch ex As Exception
            ' in practice handle exception or better avoid it
        End Try

    End Sub
#End Region

    ''' <summary>
    ''' Starts one poll cycle. The timer stays off until TimerProcessDataSema, set to 2 for the two
    ''' replies, reaches 0; a direction with no bits, or an output read skipped during a write,
    ''' counts as done at once. E.g. 16 input bits and 0 output bits leave 1, so ViewPDIN alone
    ''' re-enables the timer. When both count as done, no reply comes, and the watchdog later calls
    ''' Activate to restart the timer.
    ''' </summary>
    Private Sub TimerProcessData_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerProcessData.Tick
        WatchDogFlag = True
        TimerProcessData.Enabled = False

        TimerProcessDataSema = 2
        ' Polling needs ESTABCOM. COMREADY, which ParComm also accepts for writes, is treated here
        ' like no connection, as is a device without a communication interface. Only the first
        ' ProcessDataCollection entry is used, so it must exist.
        If Not IsNothing(D.DCI) AndAlso (D.DCI.IOL_GetCommState = IOLDT_CI.CI.eCommState.ESTABCOM And Not WrongDevice) Then

            'Sync
            If D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataIn.bitLength = 0 Then TimerProcessDataSema = TimerProcessDataSema - 1
            If D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataOut.bitLength = 0 Then TimerProcessDataSema = TimerProcessDataSema - 1

            If (D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataIn.bitLength > 0) Then
                D.DCI.IOL_ReadProcessDataInputsReq(AddressOf ViewPDIN)
            End If
            If (D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataOut.bitLength > 0) Then
                If Not PDOutWriteRunning Then

                    D.DCI.IOL_ReadProcessDataOutputsReq(AddressOf ViewPDOUT)
                Else
                    TimerProcessDataSema = TimerProcessDataSema - 1
                End If
            End If

        Else ' wrong communication mode --> clear values
            ' Without a usable connection every row is blanked and the timer restarted directly,
            ' since no replies will come.
            For i = 0 To DGV.RowCount - 1
                DGV.Rows(i).Cells("Value").Value = ""
                DGV.Rows(i).Cells("Bool").Value = My.Resources.SIO_LED_None
            Next

            TimerProcessData.Enabled = True
        End If

    End Sub

    ''' <summary>
    ''' Number of replies still expected in the current poll cycle; 0 means none is running, and
    ''' replies that arrive then are ignored.
    ''' </summary>
    Private TimerProcessDataSema As Integer = 0
    Private Delegate Sub dlg_ViewPDIN(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)
    ''' <summary>
    ''' Reply to an input read, handled on the grid's thread. The first entry's bytes are cut or
    ''' zero-padded to the configured length and stored in the input instance; visible PD_in rows
    ''' are then redrawn, with a lit or off icon for Boolean items. Hidden rows keep their old text.
    ''' </summary>
    Private Sub ViewPDIN(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)

        If Me.InvokeRequired Then
            Me.Invoke(New dlg_ViewPDIN(AddressOf ViewPDIN), ProcessData, err)
            Exit Sub
        End If

        If TimerProcessDataSema = 0 Then Exit Sub ' for Debug strategies

        If (err = IOLDT_CI.CI.eError.noerr) And Not IsNothing(ProcessData) Then
            If ProcessData.Length > 0 Then

                Dim Data() As Byte = ProcessData(0).data
                Dim PDvalid As Boolean = ProcessData(0).PDvalid
                ' Bits rounded up to whole bytes: 12 bits give (12 + 7) \ 8 = 2 bytes.
                Dim rawlen As Integer = (D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataIn.bitLength + 7) \ 8
                ReDim Preserve Data(rawlen - 1)
                Dim rErr As Datatype_Interface.eDataReadError

                rErr = D.ProcessDataInputInstance.Value.PutInstanceBytes(Data)


                For i = 0 To Rows.Length - 1
                    If Not Rows(i).isHeader AndAlso Rows(i).Value.varType = clsDeviceType.eVarType.PD_in AndAlso DGV.Rows(i).Visible = True Then
                        DGV.Rows(i).Cells("Value").Value = D.ProcessDataInputInstance.Value.InstanceItemValue(Rows(i).Value.subindex).GetValueUI(Rows(i).Value.DisplayFormat, Rows(i).Value.Gradient, Rows(i).Value.Offset)
                        If Rows(i).Value.IsBoolean Then
                            Dim ReadValue As String
                            ReadValue = D.ProcessDataInputInstance.Value.InstanceItemValue(Rows(i).Value.subindex).Value
                            Select Case ReadValue
                                Case "true", "1"
                                    DGV.Rows(i).Cells("Bool").Value = My.Resources.SIO_LED_Black
                                Case "false", "0"
                                    DGV.Rows(i).Cells("Bool").Value = My.Resources.SIO_LED_Off
                            End Select
                        End If
                    End If
                Next

            End If
        End If

        ' Counted even when the reply had an error, so the cycle still completes and the timer
        ' restarts.
        TimerProcessDataSema = TimerProcessDataSema - 1
        If TimerProcessDataSema <= 0 Then
            TimerProcessData.Enabled = True
        End If

    End Sub


    Private Delegate Sub dlg_ViewPDOUT(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)
    ''' <summary>
    ''' Reply to an output read, handled on the grid's thread, and ignored while a write is pending.
    ''' The image is stored only when the reply holds at least the configured bytes; an empty reply
    ''' stores zeros, and a shorter non-empty reply leaves the instance as it was but still redraws
    ''' visible PD_out rows.
    ''' </summary>
    Private Sub ViewPDOUT(ByRef ProcessData() As IOLDT_CI.CI.clsProcessData, ByRef err As IOLDT_CI.CI.eError)

        If Me.InvokeRequired Then
            Me.Invoke(New dlg_ViewPDOUT(AddressOf ViewPDOUT), ProcessData, err)
            Exit Sub
        End If

        ' These early exits skip the countdown below, so the timer stays off until the count
        ' reaches 0 through another reply or the watchdog calls Activate.
        If TimerProcessDataSema = 0 Then Exit Sub ' for Debug strategies
        If DGV.RowCount = 0 Then Exit Sub ' for Debug strategies
        If PDOutWriteRunning Then Exit Sub

        If err = IOLDT_CI.CI.eError.noerr Then
            Dim bitLength As Integer = D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).ProcessDataOut.bitLength
            ' Converted to bytes: 20 bits give 3 bytes.
            bitLength = (bitLength + 7) \ 8
            If Not IsNothing(ProcessData) Then
                If ProcessData.Length > 0 Then

                    Dim p As IOLDT_CI.CI.clsProcessData = ProcessData(0)
                    If p.data.Length >= bitLength Then

                        Dim OutData() As Byte = p.data
                        ReDim Preserve OutData(bitLength - 1)
                        Dim rErr As Datatype_Interface.eDataReadError
                        rErr = D.ProcessDataOutputInstance.Value.PutInstanceBytes(OutData)
                        If rErr <> Datatype_Interface.eDataReadError.NoErr Then
                            ' Error Put PD_Out
                            Exit Sub
                        End If

                    End If

                    ' A zero-length reply for outputs with a nonzero length sets every output item
                    ' from an all-zero image.
                    If (bitLength > 0) And (p.data.Length = 0) Then
                        Dim ZeroData() As Byte
                        ReDim ZeroData(bitLength - 1)
                        Dim rErr As Datatype_Interface.eDataReadError = D.ProcessDataOutputInstance.Value.PutInstanceBytes(ZeroData)
                        If rErr <> Datatype_Interface.eDataReadError.NoErr Then
                            ' Error
                            Exit Sub
                        End If

                    End If


                    For i = 0 To Rows.Length - 1
                        If Not Rows(i).isHeader AndAlso Rows(i).Value.varType = clsDeviceType.eVarType.PD_out AndAlso DGV.Rows(i).Visible = True Then
                            DGV.Rows(i).Cells("Value").Value = D.ProcessDataOutputInstance.Value.InstanceItemValue(Rows(i).Value.subindex).GetValueUI(Rows(i).Value.DisplayFormat, Rows(i).Value.Gradient, Rows(i).Value.Offset)
                            If Rows(i).Value.IsBoolean Then
                                Dim ReadValue As String
                                ReadValue = D.ProcessDataOutputInstance.Value.InstanceItemValue(Rows(i).Value.subindex).Value
                                Select Case ReadValue
                                    Case "true", "1"
                                        DGV.Rows(i).Cells("Bool").Value = My.Resources.SIO_Out_Black
                                    Case "false", "0"
                                        DGV.Rows(i).Cells("Bool").Value = My.Resources.SIO_Out_Off
                                End Select
                            End If
                        End If
                    Next

                    p = Nothing
                End If
            End If
        End If
        TimerProcessDataSema = TimerProcessDataSema - 1
        If TimerProcessDataSema <= 0 Then
            TimerProcessData.Enabled = True
        End If

    End Sub


    ''' <summary>
    ''' Runs every 1200 ms; when no poll tick set the flag since the previous watchdog tick while
    ''' active, Activate re-enables polling, e.g. after a cycle whose replies never arrived.
    ''' </summary>
    Private Sub Watchdog_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Watchdog.Tick
        If activated = True And WatchDogFlag = False Then
            Activate()
        End If
        WatchDogFlag = False
    End Sub



End Class
