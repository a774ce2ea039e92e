' Shows one device in a tab control: open builds the tabs from the device description and the
' current user role, drops the tabs that have no content, and fills structured tables for process
' data, identification, observation, parameter and diagnosis. Menus and process-data layouts from
' D are walked recursively into header rows and value rows, and a device-specific GUI control,
' when the device type has one, receives port state, parameter changes and events. Condition
' changes come back through ConditionChanged, which may switch the active process-data layout and
' re-run open, then refreshes every table and calls the owner's callback. A timer empties the
' device's event queue and passes each event on in port format. Most members use D without
' checking it, so open must run first.
Imports IOLDT_DC
Imports IOLDT_D.Device_Interface
Imports IOLDT_GUI.ucStructuredTable
Imports IOLDT_GUI.ucCommon
Imports IOLDT_IODI
Imports IOLDT_C
Imports IOLDT_CI

Public Class ucDevice
    ''' <summary>
    ''' Device whose description, instances, event queue, collapse states and active process-data
    ''' layout all the tables and tabs read and write; set by open.
    ''' </summary>
    Private D As IOLDT_D.Device_Interface
    ''' <summary>
    ''' User role passed to open, or last set by ChangeLanguageOrUserRole; it selects the role menu
    ''' set and is handed to the device GUI with the port state.
    ''' </summary>
    Private vUserRole As IOLDT_D.Device_Interface.eUserRole
    ''' <summary>
    ''' Device GUI control taken from the device type in open; it stays Nothing when the device type
    ''' has no DeviceGUI, which is why later calls test it first.
    ''' </summary>
    Private ucIODI1 As clsUcIODI
    ''' <summary>
    ''' Event descriptions used to fill in the name and description of queued events: the device
    ''' type's event collection, or D.StdEventCollection when there is no device type.
    ''' </summary>
    Private IOLEvents() As clsDeviceType.clsEvent = Nothing
    Private vLanguage As String
    Private vIODDLanguage As String
    ''' <summary>
    ''' Owner callback for changed values, stored by open and called through CheckChangedValues,
    ''' which also allows it to be Nothing.
    ''' </summary>
    Private vCheckChangedValues As D_CheckChangedValues

    ''' <summary>
    ''' Signature of the owner callback; it takes no arguments, so the owner must query the device
    ''' itself to find out what changed.
    ''' </summary>
    Public Delegate Sub D_CheckChangedValues()

    ''' <summary>
    ''' Does nothing unless D.DCI is set. The new language, IODD language and role are stored first,
    ''' so that the port state built by CommStateChanged from the current comm state already carries
    ''' them to the device GUI. The menu tables are not rebuilt here, so a role change only reaches
    ''' the device GUI and D.Language.
    ''' </summary>
    Public Sub ChangeLanguageOrUserRole(ByVal Language As String, ByVal IODDLanguage As String, ByVal UserRole As eUserRole)
        If Not IsNothing(D.DCI) Then
            vLanguage = Language
            vIODDLanguage = IODDLanguage
            vUserRole = UserRole
            CommStateChanged(D.DCI.IOL_GetCommState())
            D.Language = vIODDLanguage
        End If
    End Sub
    ''' <summary>
    ''' Builds the whole view for pD. UcGeneric1 is always opened. With a device type, each tab is
    ''' filled or removed according to what the description and role menu set provide. Without one,
    ''' every description-based tab is removed and the generic tab is activated. The event source is
    ''' then chosen and the event timer started. ConditionChanged and RefreshValues call this again
    ''' with the stored arguments when the active process-data layout changes.
    ''' </summary>
    Public Sub open(ByRef pD As IOLDT_D.Device_Interface, _
                    ByVal pUserRole As IOLDT_D.Device_Interface.eUserRole, _
                    ByVal Language As String, _
                    ByVal IODDLanguage As String, _
                    ByRef CB_CheckChangedValues As D_CheckChangedValues)

        D = pD
        vCheckChangedValues = CB_CheckChangedValues

        vUserRole = pUserRole
        vLanguage = Language
        vIODDLanguage = IODDLanguage

        ' Opened before the device-type check, so the generic tab works even for a device without
        ' a description.
        UcGeneric1.open(pD, pUserRole)

        If Not IsNothing(pD.DeviceType) Then
            UcCommon1.open(pD)


            ' Role menu set chosen below from pUserRole; any role other than Observer or
            ' Maintenance gets the specialist set.
            Dim vRoleMenuSet As clsDeviceType.clsRoleMenuSet
            'set ProcessData
            If Not IsNothing(D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection) Then
                'Set Active PD Index
                D.ActivePDIndex = GetActivePDIndex()
                ' The table gets ConditionChanged, CollapseStateChanged and CheckChangedValues as
                ' callbacks, so edits in it come back to this control; the same three are passed
                ' to every menu table.
                ucST_PD.open(pD, True, AddressOf ConditionChanged, AddressOf CollapseStateChanged, AddressOf CheckChangedValues)
                ucST_PD_open()
                ' Reapplies the collapsed rows saved by CollapseStateChanged, so rows the user
                ' folded stay folded when open is re-run.
                ucST_PD.PutCollapsedRows(D.MenuCollapseStates.ProcessData)
            Else
                ' Without a process-data collection the tab is removed; ucST_PD is still used
                ' later by refresh and ConditionChanged.
                TC.TabPages.RemoveByKey("TPProcessData")
            End If

            'set Identification
            ucST_Ident.open(pD, False, AddressOf ConditionChanged, AddressOf CollapseStateChanged, AddressOf CheckChangedValues)
            ' Unlike the other menu tabs, identification is always built. GetRoleMenuSet returns
            ' Nothing for a role outside the three known ones, and then reading
            ' identificationMenuId would fail.
            ucST_open(ucST_Ident, GetRoleMenuSet(vUserRole).identificationMenuId)
            ucST_Ident.PutCollapsedRows(D.MenuCollapseStates.Identification)


            'set RoleMenuSet
            Select Case pUserRole
                Case eUserRole.Observer
                    vRoleMenuSet = D.DeviceType.ProfileBody.DeviceFunction.UserInterface.ObserverRoleMenuSet
                Case eUserRole.Maintenance
                    vRoleMenuSet = D.DeviceType.ProfileBody.DeviceFunction.UserInterface.MaintenanceRoleMenuSet
                Case Else
                    vRoleMenuSet = D.DeviceType.ProfileBody.DeviceFunction.UserInterface.SpecialistRoleMenuSet
            End Select


            'set Observation
            If Not IsNothing(vRoleMenuSet.observationMenuId) Then
                ucST_Obs.open(pD, False, AddressOf ConditionChanged, AddressOf CollapseStateChanged, AddressOf CheckChangedValues)
                ucST_open(ucST_Obs, GetRoleMenuSet(vUserRole).observationMenuId)
                ucST_Obs.PutCollapsedRows(D.MenuCollapseStates.Observation)
            Else
                TC.TabPages.RemoveByKey("TPObservation")
            End If

            'set Parameter
            If Not IsNothing(vRoleMenuSet.parameterMenuId) Then
                ucST_Par.open(pD, False, AddressOf ConditionChanged, AddressOf CollapseStateChanged, AddressOf CheckChangedValues)
                ucST_open(ucST_Par, GetRoleMenuSet(vUserRole).parameterMenuId)
                ucST_Par.PutCollapsedRows(D.MenuCollapseStates.Parameter)
            Else
                TC.TabPages.RemoveByKey("TPParameter")
            End If

            'set Diagnosis
            If Not IsNothing(vRoleMenuSet.diagnosisMenuId) Then
                ucST_Diag.open(pD, False, AddressOf ConditionChanged, AddressOf CollapseStateChanged, AddressOf CheckChangedValues)
                ucST_open(ucST_Diag, GetRoleMenuSet(vUserRole).diagnosisMenuId)
                ucST_Diag.PutCollapsedRows(D.MenuCollapseStates.Diagnosis)
            Else
                TC.TabPages.RemoveByKey("TPDiagnosis")
            End If

            'set Device GUI
            If Not IsNothing(pD.DeviceType.DeviceGUI) Then
                ' The control instance belongs to the device type, and this tab adds it as a
                ' child; both the normal and the direct IODI are handed to it before it is placed.
                ucIODI1 = pD.DeviceType.DeviceGUI.ucIODI
                ucIODI1.SetIODI(pD.IODI)
                ucIODI1.SetIODI_direct(pD.IODI_direct)
                TC.TabPages("TPDeviceGUI").Controls.Add(ucIODI1)
            Else
                TC.TabPages.RemoveByKey("TPDeviceGUI")
            End If

            'set IODD
            If (Custom.AddIn.C8 And Custom.AddIn.CustomV5) > 0 Then
                UcIODD1.IODD = pD.DeviceType.UsedIODD
            Else
                TC.TabPages.RemoveByKey("TPIODD")
            End If
        Else
            ' Without a device description only the generic tab can be shown, so it is made the
            ' active control directly.
            TC.TabPages.RemoveByKey("TPCommon")
            TC.TabPages.RemoveByKey("TPProcessData")
            TC.TabPages.RemoveByKey("TPIdentification")
            TC.TabPages.RemoveByKey("TPObservation")
            TC.TabPages.RemoveByKey("TPParameter")
            TC.TabPages.RemoveByKey("TPDiagnosis")
            TC.TabPages.RemoveByKey("TPDeviceGUI")
            TC.TabPages.RemoveByKey("TPIODD")
            UcGeneric1.Activate()
        End If

        If Not IsNothing(D.DeviceType) Then
            IOLEvents = D.DeviceType.ProfileBody.DeviceFunction.EventCollection
        Else
            IOLEvents = D.StdEventCollection
        End If

        ' Event polling starts only after IOLEvents is set, so the first tick can already resolve
        ' event names.
        TimerEvents.Enabled = True
    End Sub


    ''' <summary>
    ''' Converts the connection state into a port state for the device GUI and adds the process-data
    ''' access, role and both languages. It returns early when there is no device, device type or
    ''' device GUI, so it is safe to call before open. SwitchedOff is reported to the device GUI as
    ''' NotConnected; every other state maps to the value of the same name.
    ''' </summary>
    Public Sub CommStateChanged(ByVal CommState As CI.eDeviceConnected)
        Dim PortState As iIODI.clsPortState
        If IsNothing(D) Then Exit Sub
        If IsNothing(D.DeviceType) Then Exit Sub
        If IsNothing(D.DeviceType.DeviceGUI) Then Exit Sub
        PortState = New iIODI.clsPortState

        Select Case CommState
            Case CI.eDeviceConnected.NotConnected
                PortState.CommState = iIODI.eCommState.NotConnected
            Case CI.eDeviceConnected.ConnectedCorrect
                PortState.CommState = iIODI.eCommState.ConnectedCorrect
            Case CI.eDeviceConnected.ConnectedIncorrect
                PortState.CommState = iIODI.eCommState.ConnectedIncorrect
            Case CI.eDeviceConnected.ConnectedWrongDevice
                PortState.CommState = iIODI.eCommState.ConnectedWrongDevice
            Case CI.eDeviceConnected.SwitchedOff
                PortState.CommState = iIODI.eCommState.NotConnected
        End Select
        PortState.PDAccess = D.PDAccess
        PortState.UserRole = vUserRole
        PortState.Language = vLanguage
        PortState.IODDLanguage = vIODDLanguage
        ucIODI1.PortStateChanged(PortState)
    End Sub

    ''' <summary>
    ''' Stores the current collapsed rows of all five tables in D, so the next open can restore them
    ''' through PutCollapsedRows.
    ''' </summary>
    Private Sub CollapseStateChanged()
        D.MenuCollapseStates = GetMenuCollapseStates()
    End Sub

    Private Sub CheckChangedValues()
        If Not (IsNothing(vCheckChangedValues)) Then
            vCheckChangedValues()
        End If
    End Sub


#Region "refresh values ************************************************************************"

    ''' <summary>
    ''' Lets ConditionChanged re-enter itself through Control.Invoke with the same three arguments.
    ''' </summary>
    Private Delegate Sub dlg_ConditionChanged(ByVal Index As Integer, ByVal subindex As Integer, ByVal isCommand As Boolean)

    ''' <summary>
    ''' Called by the tables when a value changes. It is marshalled onto the UI thread through
    ''' ucST_PD, because the following steps update controls. If the changed variable drives the
    ''' process-data layout and the selected layout no longer matches, the whole view is rebuilt.
    ''' All tables then refresh. A variable that modifies others also triggers an upload from the
    ''' device in online mode or for a command, followed by a full refresh and the owner callback.
    ''' </summary>
    Public Sub ConditionChanged(ByVal Index As Integer, ByVal subindex As Integer, ByVal isCommand As Boolean)
        If ucST_PD.InvokeRequired Then
            ucST_PD.Invoke(New dlg_ConditionChanged(AddressOf ConditionChanged), Index, subindex, isCommand)
        Else
            If isPDCondition(Index, subindex) Then
                If D.ActivePDIndex <> GetActivePDIndex() Then
                    If Not IsNothing(D.DeviceType) Then
                        'Set Active PD Index
                        D.ActivePDIndex = GetActivePDIndex()
                        ' Re-running open rebuilds the process-data table for the new layout;
                        ' D.ActivePDIndex is set just before, so open computes the same value.
                        open(D, vUserRole, vLanguage, vIODDLanguage, vCheckChangedValues)
                    End If
                End If
            End If


            ' Conditions are refreshed on the process-data table and plain values on the menu
            ' tables; rows guarded by a condition can appear or vanish after any change.
            ucST_PD.RefreshConditions()

            ucST_Ident.RefreshValues()
            ucST_Obs.RefreshValues()
            ucST_Par.RefreshValues()
            ucST_Diag.RefreshValues()

            ' The changed variable is looked up by index only, so the subindex has no effect on
            ' this decision.
            If D.VariableInstance(Index).varType.modifiesOtherVariables Then
                'upload if Offline Mode is not active
                If D.WriteMode = eWriteMode.Online Or isCommand Then
                    ' In offline write mode only commands upload, because ordinary edits are kept
                    ' locally until they are written.
                    D.Upload()
                End If

                'update signals in DeviceGUI (Instances may be changed in VarInstances)
                RefreshValues()

                ' RefreshValues above already calls the owner callback once; this line calls it
                ' again.
                CheckChangedValues()
            End If
        End If
    End Sub

    ''' <summary>
    ''' True when Index and subindex name the variable and subindex tested by the condition of the
    ''' first process-data layout. With no layouts or a single one there is no condition, so it is
    ''' always False. The first layout's condition is taken as the one that selects among all
    ''' layouts.
    ''' </summary>
    Private Function isPDCondition(ByVal Index As Integer, ByVal subindex As Integer) As Boolean

        If IsNothing(D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection) OrElse D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection.Length = 1 Then Return False

        'get first Condition tpr active PD
        Dim Condition As clsIODD.s_Condition
        Condition = D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).Condition

        Dim Variable As clsDeviceType.clsVariable
        Variable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Condition.variableId)

        Return (Condition.subindex = subindex And Variable.index = Index)
    End Function

    ''' <summary>
    ''' Chooses the process-data layout by reading the current parameter value of the variable named
    ''' in the first layout's condition and returning the first layout whose condition value equals
    ''' it as a string. For example, if that subindex holds "2" and the layouts carry condition
    ''' values "0", "1" and "2", the result is 2. When no layout matches, 0 is returned.
    ''' </summary>
    Private Function GetActivePDIndex() As Integer
        ' With a single entry, or none, there is no condition to evaluate, so layout 0 is used.
        If IsNothing(D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection) OrElse D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection.Length = 1 Then Return 0

        'get first Condition tpr active PD
        Dim Condition As clsIODD.s_Condition
        Condition = D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(0).Condition

        'get Value of Condition
        Dim Variable As clsDeviceType.clsVariable
        Variable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(Condition.variableId)
        Dim ConditionValue As String
        ' The value comes from D's parameter instance of the condition variable, so it reflects
        ' what D holds now, whether or not it has been written to the device.
        ConditionValue = D.Instance(Variable.index, clsDeviceType.eVarType.Parameter).Value.InstanceItemValue(Condition.subindex).Value

        'get work DevicetypeIX
        For i = 0 To D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection.Length - 1
            'get the correct ProcessData CollectionIX
            If D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection(i).Condition.value = ConditionValue Then
                Return i
            End If
        Next
        Return 0
    End Function


    ''' <summary>
    ''' Refreshes everything from D. A change of the selected process-data layout rebuilds the view
    ''' through open first; then the tables refresh, the device GUI is told parameters may have
    ''' changed, and the owner callback runs. ActivateDeactivate also calls it when the user leaves
    ''' the device GUI tab.
    ''' </summary>
    Public Sub RefreshValues()
        If D.ActivePDIndex <> GetActivePDIndex() Then
            open(D, vUserRole, vLanguage, vIODDLanguage, vCheckChangedValues)
        End If

        ucST_PD.RefreshConditions()

        ucST_Ident.RefreshValues()
        ucST_Obs.RefreshValues()
        ucST_Par.RefreshValues()
        ucST_Diag.RefreshValues()

        'device gui
        If Not IsNothing(ucIODI1) Then
            ucIODI1.ParameterChanged()
        End If

        CheckChangedValues()
    End Sub
#End Region


    ''' <summary>
    ''' Marks the five tables as showing a device that does not match the connected one; how they
    ''' show this is up to the table control.
    ''' </summary>
    Public Sub SetWrongDevice(ByVal WrongDevice As Boolean)
        ucST_PD.WrongDevice = WrongDevice
        ucST_Ident.WrongDevice = WrongDevice
        ucST_Obs.WrongDevice = WrongDevice
        ucST_Par.WrongDevice = WrongDevice
        ucST_Diag.WrongDevice = WrongDevice
    End Sub

#Region "Collapse-States"
    ''' <summary>
    ''' Collects the collapsed rows of the five tables; a table that was never opened still
    ''' contributes whatever GetCollapsedRows returns for it.
    ''' </summary>
    Public Function GetMenuCollapseStates() As clsMenuCollapseStates
        GetMenuCollapseStates = New clsMenuCollapseStates

        GetMenuCollapseStates.ProcessData = ucST_PD.GetCollapsedRows
        GetMenuCollapseStates.Identification = ucST_Ident.GetCollapsedRows
        GetMenuCollapseStates.Observation = ucST_Obs.GetCollapsedRows
        GetMenuCollapseStates.Parameter = ucST_Par.GetCollapsedRows
        GetMenuCollapseStates.Diagnosis = ucST_Diag.GetCollapsedRows

    End Function

#End Region

#Region "ucStructuredTable open alt"
    ''' <summary>
    ''' Adds the inputs and outputs of every process-data layout, not only the active one, each with
    ''' that layout's condition on its header row, so RefreshConditions can show just the rows of
    ''' the selected layout. D.ActivePDIndex points at each layout while its rows are added and is
    ''' then put back to the value open computed. A side with bitLength 0 adds no rows.
    ''' </summary>
    Private Sub ucST_PD_open()
        Dim vPD As clsDeviceType.clsProcessData()
        Dim vActivePDIndexBack As Integer

        vPD = D.DeviceType.ProfileBody.DeviceFunction.ProcessDataCollection
        vActivePDIndexBack = D.ActivePDIndex
        For i = 0 To vPD.Length - 1
            If vPD(i).ProcessDataIn.bitLength > 0 Then
                D.ActivePDIndex = i
                ucST_PDIO_open(vPD(i).ProcessDataIn, vPD(i).Condition, "Process Data Inputs", clsDeviceType.eVarType.ProcessDataIn)
            End If
            If vPD(i).ProcessDataOut.bitLength > 0 Then
                D.ActivePDIndex = i
                ucST_PDIO_open(vPD(i).ProcessDataOut, vPD(i).Condition, "Process Data Outputs", clsDeviceType.eVarType.ProcessDataOut)
            End If
        Next
        ucST_PD.RefreshConditions()

        D.ActivePDIndex = vActivePDIndexBack


        ' The tab state is synced here because open may run while the process-data tab is already
        ' selected.
        ActivateDeactivate()
    End Sub

    Private Delegate Sub dlg_ActivateDeactivate()

    ''' <summary>
    ''' Name of the tab selected at the previous call; it starts empty, so the first call never
    ''' treats the device GUI tab as left.
    ''' </summary>
    Private lastTab As String = ""
    ''' <summary>
    ''' Runs on the tab control's thread and keeps only the control for the selected tab active: the
    ''' process-data table, the generic control, the device GUI or the IODD view. The four menu tabs
    ''' deactivate all of them, since their tables are not switched here.
    ''' </summary>
    Private Sub ActivateDeactivate()
        If TC.InvokeRequired Then
            TC.Invoke(New dlg_ActivateDeactivate(AddressOf ActivateDeactivate))
        Else
            ' Leaving the device GUI tab triggers a full refresh, so the tables show values that
            ' may have changed while that tab was shown.
            If lastTab = "TPDeviceGUI" Then RefreshValues()
            Dim newTab As String = TC.SelectedTab.Name
            Select Case newTab
                Case "TPCommon"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPProcessData"
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    ucST_PD.Activate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPIdentification"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPObservation"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPParameter"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPDiagnosis"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPGeneric"
                    ucST_PD.Deactivate()
                    UcGeneric1.Activate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPDeviceGUI"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Activate()
                    If Not IsNothing(UcIODD1) Then UcIODD1.deactivate()
                Case "TPIODD"
                    ucST_PD.Deactivate()
                    UcGeneric1.Deactivate()
                    If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
                    UcIODD1.Activate()
            End Select
            lastTab = newTab
        End If
    End Sub

    ''' <summary>
    ''' Stops the process-data table, the generic control and the device GUI, if there is one.
    ''' </summary>
    Public Sub Deactivate()
        ucST_PD.Deactivate()
        UcGeneric1.Deactivate()
        If Not IsNothing(ucIODI1) Then ucIODI1.Deactivate()
    End Sub

    ''' <summary>
    ''' Adds the rows for one direction of one process-data layout. A simple type gives a header row
    ''' titled with Title and carrying Condition, followed by one value row at subindex 0. A record
    ''' type gives a header named after the process data and one row per record item at its
    ''' subindex. Inputs are always read-only text; outputs are write-only, and their input type
    ''' depends on the button value, single values and value range.
    ''' </summary>
    Private Sub ucST_PDIO_open(ByRef PDIO As clsDeviceType.clsProcessDataIO, _
                               ByRef Condition As clsIODD.s_Condition, _
                               ByVal Title As String, _
                               ByVal IO As clsDeviceType.eVarType)
        Dim vRow As ucStructuredTable.clsRow, vHeaderRow As ucStructuredTable.clsRow
        Dim vPDInfo As clsDeviceType.clsProcessDataInfo = Nothing

        ' Index is 0 in every row because process-data rows are located by varType, with subindex
        ' selecting the record item.
        If PDIO.Datatype.ComplexDataTypeT = clsDeviceType.eComplexDataType.SimpleDatatype Then
            vHeaderRow = New ucStructuredTable.clsRow(D)
            vHeaderRow.HeaderName = Title
            vHeaderRow.isHeader = True
            vHeaderRow.condition = Condition
            ucST_PD.AddRow(vHeaderRow)

            vRow = New ucStructuredTable.clsRow(D)
            vRow.Value = New ucStructuredTable.clsValue
            vRow.Value.varType = IO
            vRow.Value.index = 0
            vRow.Value.subindex = 0

            ' Display format, gradient, offset and unit come from the user-interface process-data
            ' reference with the same id; with no such reference those properties are left as the
            ' new clsValue has them.
            vPDInfo = PDInfo(PDIO.id)
            If Not IsNothing(vPDInfo) Then
                vRow.Value.DisplayFormat = vPDInfo.displayFormat
                vRow.Value.Gradient = vPDInfo.gradient
                vRow.Value.Offset = vPDInfo.offset
                vRow.Value.ButtonValue = ""
                vRow.Value.Unit = vPDInfo.unit.Abbr
            End If
            vRow.HeaderName = PDIO.Name

            If IO = clsDeviceType.eVarType.ProcessDataIn Then
                vRow.Value.AccessRights = clsIODD.eAccessRights.ReadOnly
                vRow.Value.ValueType = eValueType.text
            Else
                vRow.Value.AccessRights = clsIODD.eAccessRights.WriteOnly
                With PDIO.Datatype.SimpleDataType
                    'fill checkboxitem if Value is selectable
                    If vRow.Value.ButtonValue <> "" Then
                        vRow.Value.ValueType = eValueType.button
                    ElseIf Not (IsNothing(.SingleValue)) And IsNothing(.ValueRange) Then
                        vRow.Value.ValueType = eValueType.enumeration
                    ElseIf Not (IsNothing(.SingleValue)) And Not (IsNothing(.ValueRange)) Then
                        vRow.Value.ValueType = eValueType.valueRangeWithEnum
                    Else
                        vRow.Value.ValueType = eValueType.text
                    End If
                End With
            End If
            ' Booleans are flagged separately from ValueType, so a boolean output with single
            ' values still counts as an enumeration here.
            vRow.Value.IsBoolean = PDIO.Datatype.SimpleDataType.SimpleDataTypeT = clsDeviceType.eSimpleDataTypeT.BooleanT
            ucST_PD.AddRow(vRow)
        Else
            'add Header
            Dim vLevel As Integer = 0
            Dim firstStandardItem As Boolean = False
            vHeaderRow = New ucStructuredTable.clsRow(D)
            vHeaderRow.HeaderName = PDIO.Name
            vHeaderRow.isHeader = True
            vHeaderRow.Level = vLevel
            ' Rows nested under this header go one level deeper; the grouping headers below deepen
            ' it again.
            vLevel += 1
            vHeaderRow.condition = Condition
            ucST_PD.AddRow(vHeaderRow)


            'add Standard Items Header
            If PDIO.Datatype.RecordItem.Length >= 0 Then
                ' The grouping headers are added only when the last record item is flagged safe.
                ' Then "Standard Items" sits at level 1 and the item rows at level 2.
                If PDIO.Datatype.RecordItem(PDIO.Datatype.RecordItem.Length - 1).safeItem = True Then
                    firstStandardItem = True
                    vHeaderRow = New ucStructuredTable.clsRow(D)
                    vHeaderRow.HeaderName = "Standard Items"
                    vHeaderRow.isHeader = True
                    vHeaderRow.Level = vLevel
                    vLevel += 1
                    ucST_PD.AddRow(vHeaderRow)
                End If
            End If


            'add Rows
            For i = 0 To PDIO.Datatype.RecordItem.Length - 1
                ' Before the first safe item a "Safety Items" header is inserted at the level of
                ' "Standard Items". For items a, b, s1 and s2, where only s1 and s2 are safe, the
                ' order is: the header, Standard Items, a, b, Safety Items, s1, s2. Only the top
                ' header carries Condition.
                If firstStandardItem And PDIO.Datatype.RecordItem(i).safeItem Then
                    firstStandardItem = False
                    Dim vHr As clsRow = New clsRow(D)
                    vHr.HeaderName = "Safety Items"
                    vHr.isHeader = True
                    vHr.Level = vLevel - 1
                    ucST_PD.AddRow(vHr)
                End If


                vRow = New ucStructuredTable.clsRow(D)
                vRow.Value = New ucStructuredTable.clsValue
                vRow.Value.varType = IO
                vRow.Value.index = 0
                vRow.Value.subindex = PDIO.Datatype.RecordItem(i).subindex
                vRow.Level = vLevel

                ' Display data is looked up per record item by process-data id and subindex; items
                ' without an entry keep the defaults.
                Dim vPDRIInfo As clsDeviceType.clsProcessDataRecordItemInfo = PDRIInfo(PDIO.id, vRow.Value.subindex)
                If Not IsNothing(vPDRIInfo) Then
                    vRow.Value.DisplayFormat = vPDRIInfo.displayFormat
                    vRow.Value.Gradient = vPDRIInfo.gradient
                    vRow.Value.Offset = vPDRIInfo.offset
                    vRow.Value.ButtonValue = ""
                    vRow.Value.Unit = vPDRIInfo.unit.Abbr
                End If
                Dim vName As String = PDIO.Datatype.RecordItem(i).Name
                vRow.HeaderName = vName
                If IO = clsDeviceType.eVarType.ProcessDataIn Then
                    vRow.Value.ValueType = eValueType.text
                    vRow.Value.AccessRights = clsIODD.eAccessRights.ReadOnly
                Else
                    vRow.Value.AccessRights = clsIODD.eAccessRights.WriteOnly
                    With PDIO.Datatype.RecordItem(i).SimpleDatatype
                        'fill checkboxitem if Value is selectable
                        If vRow.Value.ButtonValue <> "" Then
                            vRow.Value.ValueType = eValueType.button
                        ElseIf Not (IsNothing(.SingleValue)) And IsNothing(.ValueRange) Then
                            vRow.Value.ValueType = eValueType.enumeration
                        ElseIf Not (IsNothing(.SingleValue)) And Not (IsNothing(.ValueRange)) Then
                            vRow.Value.ValueType = eValueType.valueRangeWithEnum
                        Else
                            vRow.Value.ValueType = eValueType.text
                        End If
                    End With
                End If
                vRow.Value.IsBoolean = PDIO.Datatype.RecordItem(i).SimpleDatatype.SimpleDataTypeT = clsDeviceType.eSimpleDataTypeT.BooleanT
                ucST_PD.AddRow(vRow)
            Next
        End If
    End Sub

    ''' <summary>
    ''' Returns the display data of the first user-interface process-data reference whose
    ''' processDataId equals PDCIOid, or Nothing when the collection is missing or nothing matches.
    ''' </summary>
    Private Function PDInfo(ByVal PDCIOid As String) As clsDeviceType.clsProcessDataInfo
        With D.DeviceType.ProfileBody.DeviceFunction.UserInterface
            If Not IsNothing(D.DeviceType.ProfileBody.DeviceFunction.UserInterface.ProcessDataRefCollection) Then
                For i = 0 To .ProcessDataRefCollection.Length - 1
                    If PDCIOid = .ProcessDataRefCollection(i).processDataId Then
                        Return .ProcessDataRefCollection(i).ProcessDataInfo
                    End If
                Next
            End If
        End With
        Return Nothing
    End Function
    ''' <summary>
    ''' Like PDInfo, but it goes on to the record item whose subindex, converted with CInt, equals
    ''' subindex. If a reference with that id has no matching record item, later references with the
    ''' same id are still searched. It returns Nothing when nothing matches.
    ''' </summary>
    Private Function PDRIInfo(ByVal PDCIOid As String, ByVal subindex As Integer) As clsDeviceType.clsProcessDataRecordItemInfo
        With D.DeviceType.ProfileBody.DeviceFunction.UserInterface
            If Not IsNothing(D.DeviceType.ProfileBody.DeviceFunction.UserInterface.ProcessDataRefCollection) Then
                For i = 0 To .ProcessDataRefCollection.Length - 1
                    If PDCIOid = .ProcessDataRefCollection(i).processDataId Then
                        If Not IsNothing(.ProcessDataRefCollection(i).ProcessDataRecordItemInfo) Then
                            For j = 0 To .ProcessDataRefCollection(i).ProcessDataRecordItemInfo.Length - 1
                                If CInt(.ProcessDataRefCollection(i).ProcessDataRecordItemInfo(j).subindex) = subindex Then
                                    Return .ProcessDataRefCollection(i).ProcessDataRecordItemInfo(j)
                                End If
                            Next
                        End If
                    End If
                Next
            End If
        End With
        Return Nothing
    End Function


    ''' <summary>
    ''' Expands every menu whose id equals TopMenuId, each from level 0; if none matches, the table
    ''' gets no rows. Conditions are refreshed afterwards, so guarded rows start in the right
    ''' visibility.
    ''' </summary>
    Private Sub ucST_open(ByRef uc As ucStructuredTable, ByRef TopMenuId As String)
        With D.DeviceType.ProfileBody.DeviceFunction.UserInterface
            For i = 0 To .MenuCollection.Length - 1
                If .MenuCollection(i).id = TopMenuId Then

                    GetMenu(uc, i, 0)
                End If
            Next
        End With
        uc.RefreshConditions()
    End Sub

    ''' <summary>
    ''' Returns the menu set for the three known roles, and Nothing for any other role.
    ''' </summary>
    Private Function GetRoleMenuSet(ByVal UserRole As eUserRole) As clsDeviceType.clsRoleMenuSet
        With D.DeviceType.ProfileBody.DeviceFunction.UserInterface
            Select Case UserRole
                Case eUserRole.Specialist
                    Return .SpecialistRoleMenuSet
                Case eUserRole.Maintenance
                    Return .MaintenanceRoleMenuSet
                Case eUserRole.Observer
                    Return .ObserverRoleMenuSet
            End Select
        End With
        Return Nothing
    End Function

    ''' <summary>
    ''' Adds the rows of menu ix at Level. A reference to another menu adds a header with that
    ''' menu's name and the reference's condition, then recurses one level deeper. A variable
    ''' reference with subindex 0 adds the whole variable: one row for a simple type, otherwise one
    ''' row per record item. A reference with a subindex adds a single record-item row.
    ''' </summary>
    Private Sub GetMenu(ByRef ucST As ucStructuredTable, ByVal ix As Integer, ByVal Level As Integer)
        With D.DeviceType.ProfileBody.DeviceFunction.UserInterface
            Dim Menu As clsDeviceType.clsMenu = .MenuCollection(ix)
            For i = 0 To Menu.UIRef.Length - 1
                If Menu.UIRef(i).menuId <> "" Then
                    For j = 0 To .MenuCollection.Length - 1
                        ' Every menu with this id is expanded, not only the first.
                        If .MenuCollection(j).id = Menu.UIRef(i).menuId Then
                            Dim vRow As ucStructuredTable.clsRow = New ucStructuredTable.clsRow(D)
                            vRow.HeaderName = .MenuCollection(j).Name
                            vRow.Level = Level
                            vRow.isHeader = True
                            vRow.condition = Menu.UIRef(i).Condition
                            ucST.AddRow(vRow)
                            GetMenu(ucST, j, Level + 1)
                        End If
                    Next
                Else
                    If Menu.UIRef(i).subindex = 0 Then
                        Dim vVariableId As String = Menu.UIRef(i).variableId
                        Dim vVar As clsDeviceType.clsVariable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId)
                        If D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId).Datatype.ComplexDataTypeT = clsDeviceType.eComplexDataType.SimpleDatatype Then
                            Dim vRow As ucStructuredTable.clsRow = New ucStructuredTable.clsRow(D)
                            vRow.Value = New ucStructuredTable.clsValue
                            vRow.Value.varType = clsDeviceType.eVarType.Parameter
                            vRow.Value.index = vVar.index
                            vRow.Value.subindex = 0
                            vRow.Value.VariableId = vVar.id
                            vRow.Value.DisplayFormat = Menu.UIRef(i).displayFormat
                            vRow.Value.Gradient = Menu.UIRef(i).gradient
                            vRow.Value.Offset = Menu.UIRef(i).offset
                            vRow.Value.ButtonValue = Menu.UIRef(i).buttonValue
                            ' Button values "true" and "false" are compared without regard to case
                            ' and stored as "1" and "0"; any other text is kept as written.
                            If LCase(vRow.Value.ButtonValue) = "true" Then
                                vRow.Value.ButtonValue = "1"
                            End If
                            If LCase(vRow.Value.ButtonValue) = "false" Then
                                vRow.Value.ButtonValue = "0"
                            End If
                            If vRow.Value.ButtonValue <> "" Then
                                vRow.Value.ValueType = eValueType.button
                            ElseIf Not (IsNothing(vVar.Datatype.SimpleDataType.SingleValue)) And IsNothing(vVar.Datatype.SimpleDataType.ValueRange) Then
                                vRow.Value.ValueType = eValueType.enumeration
                            ElseIf Not (IsNothing(vVar.Datatype.SimpleDataType.SingleValue)) And Not (IsNothing(vVar.Datatype.SimpleDataType.ValueRange)) Then
                                vRow.Value.ValueType = eValueType.valueRangeWithEnum
                            Else
                                vRow.Value.ValueType = eValueType.text
                            End If
                            vRow.HeaderName = vVar.Name
                            vRow.Description = vVar.Description

                            ' A restriction on the menu reference overrides the variable's own
                            ' access rights.
                            If Menu.UIRef(i).accessRightRestriction <> clsIODD.eAccessRights.none Then
                                vRow.Value.AccessRights = Menu.UIRef(i).accessRightRestriction
                            Else
                                vRow.Value.AccessRights = vVar.accessRights
                            End If
                            vRow.Value.Unit = Menu.UIRef(i).unit.Abbr
                            vRow.Level = Level
                            ucST.AddRow(vRow)
                        ElseIf D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId).Datatype.ComplexDataTypeT = clsDeviceType.eComplexDataType.ArrayT Then
                            For j = 0 To D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId).Datatype.RecordItem.Length - 1
                                Dim vRow As ucStructuredTable.clsRow = New ucStructuredTable.clsRow(D)
                                vRow.Value = New ucStructuredTable.clsValue
                                vRow.Value.varType = clsDeviceType.eVarType.Parameter
                                vRow.Value.index = vVar.index
                                vRow.Value.subindex = vVar.Datatype.RecordItem(j).subindex
                                vRow.Value.VariableId = vVar.id
                                If Not IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.SingleValue) And IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.ValueRange) Then
                                    vRow.Value.ValueType = eValueType.enumeration
                                ElseIf Not (IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.SingleValue)) And Not (IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.ValueRange)) Then
                                    vRow.Value.ValueType = eValueType.valueRangeWithEnum
                                Else
                                    vRow.Value.ValueType = eValueType.text
                                End If
                                vRow.HeaderName = CStr(vVar.Name & "." & vVar.Datatype.RecordItem(j).Name)
                                If vVar.Datatype.RecordItem(j).Description = "" Then
                                    vRow.Description = vVar.Description
                                Else
                                    vRow.Description = vVar.Datatype.RecordItem(j).Description
                                End If
                                If vVar.Datatype.RecordItem(j).accessRightRestriction <> clsIODD.eAccessRights.none Then
                                    vRow.Value.AccessRights = vVar.Datatype.RecordItem(j).accessRightRestriction
                                Else
                                    vRow.Value.AccessRights = vVar.accessRights
                                End If
                                vRow.Level = Level
                                ucST.AddRow(vRow)
                            Next
                        Else
                            ' Other complex types also get one row per record item, but named by
                            ' the item alone and always with the variable's access rights; no
                            ' display format, button or unit is taken from the menu reference.
                            For j = 0 To D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId).Datatype.RecordItem.Length - 1
                                Dim vRow As ucStructuredTable.clsRow = New ucStructuredTable.clsRow(D)
                                vRow.Value = New ucStructuredTable.clsValue
                                vRow.Value.varType = clsDeviceType.eVarType.Parameter
                                vRow.Value.index = vVar.index
                                vRow.Value.subindex = vVar.Datatype.RecordItem(j).subindex
                                vRow.Value.VariableId = vVar.id
                                If Not IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.SingleValue) And IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.ValueRange) Then
                                    vRow.Value.ValueType = eValueType.enumeration
                                ElseIf Not (IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.SingleValue)) And Not (IsNothing(vVar.Datatype.RecordItem(j).SimpleDatatype.ValueRange)) Then
                                    vRow.Value.ValueType = eValueType.valueRangeWithEnum
                                Else
                                    vRow.Value.ValueType = eValueType.text
                                End If
                                vRow.HeaderName = vVar.Datatype.RecordItem(j).Name
                                vRow.Description = vVar.Datatype.RecordItem(j).Description
                                vRow.Value.AccessRights = vVar.accessRights
                                vRow.Level = Level
                                ucST.AddRow(vRow)
                            Next
                        End If
                    Else
                        Dim vVariableId As String = Menu.UIRef(i).variableId
                        Dim vVar As clsDeviceType.clsVariable = D.DeviceType.ProfileBody.DeviceFunction.GetVariable(vVariableId)
                        Dim vRi As clsDeviceType.clsRecordItem = D.DeviceType.ProfileBody.DeviceFunction.GetRecordItem(vVariableId, Menu.UIRef(i).subindex)
                        Dim vRow As ucStructuredTable.clsRow = New ucStructuredTable.clsRow(D)
                        vRow.Value = New ucStructuredTable.clsValue

                        Dim vVarName As String
                        ' When the description has no variable for this id, the row is addressed
                        ' as index 1 with a fixed name, so it can still be shown.
                        If (vVariableId = "V_DirectParameters_2") And IsNothing(vVar) Then
                            vRow.Value.index = 1
                            vRow.Value.VariableId = "V_DirectParameters_2"
                            vVarName = "Direct Parameters 2"
                        Else
                            vRow.Value.index = vVar.index
                            vRow.Value.VariableId = vVar.id
                            vVarName = vVar.Name
                        End If
                        vRow.Value.subindex = Menu.UIRef(i).subindex

                        vRow.Value.DisplayFormat = Menu.UIRef(i).displayFormat
                        vRow.Value.Gradient = Menu.UIRef(i).gradient
                        vRow.Value.Offset = Menu.UIRef(i).offset
                        vRow.Value.ButtonValue = Menu.UIRef(i).buttonValue
                        If LCase(vRow.Value.ButtonValue) = "true" Then
                            vRow.Value.ButtonValue = "1"
                        End If
                        If LCase(vRow.Value.ButtonValue) = "false" Then
                            vRow.Value.ButtonValue = "0"
                        End If

                        ' With a known record item, the precedence for access rights is: the menu
                        ' reference restriction, then the record item restriction, then the
                        ' variable's rights.
                        If Not (IsNothing(vRi)) Then
                            If vRow.Value.ButtonValue <> "" Then
                                vRow.Value.ValueType = eValueType.button
                            Else
                                With vRi.SimpleDatatype
                                    If Not (IsNothing(.SingleValue)) And IsNothing(.ValueRange) Then
                                        vRow.Value.ValueType = eValueType.enumeration
                                    ElseIf Not (IsNothing(.SingleValue)) And Not (IsNothing(.ValueRange)) Then
                                        vRow.Value.ValueType = eValueType.valueRangeWithEnum
                                    Else
                                        vRow.Value.ValueType = eValueType.text
                                    End If
                                End With
                            End If
                            vRow.HeaderName = CStr(vVar.Name & "." & vRi.Name)
                            If vRi.Description = "" Then
                                vRow.Description = vVar.Description
                            Else
                                vRow.Description = vRi.Description
                            End If

                            If Menu.UIRef(i).accessRightRestriction <> clsIODD.eAccessRights.none Then
                                vRow.Value.AccessRights = Menu.UIRef(i).accessRightRestriction
                            ElseIf vRi.accessRightRestriction <> clsIODD.eAccessRights.none Then
                                vRow.Value.AccessRights = vRi.accessRightRestriction
                            Else
                                vRow.Value.AccessRights = vVar.accessRights
                            End If

                        Else 'DirectParameter
                            ' Without a record item description the row falls back to direct
                            ' access: a button row becomes write-only, and any other row is plain
                            ' text with access rights none; the name ends in ".###".
                            If vRow.Value.ButtonValue <> "" Then
                                vRow.Value.ValueType = eValueType.button
                                vRow.Value.AccessRights = clsIODD.eAccessRights.WriteOnly
                            Else
                                vRow.Value.ValueType = eValueType.text
                                vRow.Value.AccessRights = clsIODD.eAccessRights.none
                            End If
                            vRow.HeaderName = CStr(vVarName & ".###")
                            If Not IsNothing(vVar) Then
                                vRow.Description = vVar.Description
                            End If
                        End If
                        ' Unit and level are set for both branches.
                        vRow.Value.Unit = Menu.UIRef(i).unit.Abbr
                        vRow.Level = Level
                        ucST.AddRow(vRow)
                    End If
                End If
            Next
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Every tab switch updates which controls are active and refreshes values when the device GUI
    ''' tab is left.
    ''' </summary>
    Private Sub TC_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TC.SelectedIndexChanged
        ActivateDeactivate()
    End Sub


    ''' <summary>
    ''' Empties D's event queue on every tick and converts each event to port format. The code is
    ''' written as "0x" followed by HEX4 of the event code, and the type and mode become single
    ''' letters, or a space for any other value. Name and description come from IOLEvents; with
    ''' several entries for one code the last match wins, and with none they stay unset. Each event
    ''' goes to the generic control, and also to the device GUI when the device type has one.
    ''' </summary>
    Private Sub TimerEvents_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TimerEvents.Tick
        Dim DEvent As CI.clsEvent
        While D.EventQueue.Count > 0
            DEvent = D.EventQueue.Dequeue
            'Event into IODI-Format transfer
            '******************************
            Dim PortEvent As New iIODI.clsEvent


            PortEvent.appeared = DEvent.appeared
            PortEvent.Code = "0x" & HEX4(DEvent.EventCode)

            'for readability of the colors 
            Select Case DEvent.Type
                Case CI.eEventType.Error
                    PortEvent.Type = "E"
                Case CI.eEventType.Notification
                    PortEvent.Type = "N"
                Case CI.eEventType.Warning
                    PortEvent.Type = "W"
                Case Else
                    PortEvent.Type = " "
            End Select


            'for readability of the colors 
            Select Case DEvent.Mode
                Case CI.eEventMode.appears
                    PortEvent.Mode = "a"
                Case CI.eEventMode.disappears
                    PortEvent.Mode = "d"
                Case CI.eEventMode.single_shot
                    PortEvent.Mode = "s"
                Case Else
                    PortEvent.Mode = " "
            End Select

            PortEvent.PDValid = DEvent.PDValid
            If Not IsNothing(IOLEvents) Then
                For j = 0 To IOLEvents.Length - 1
                    If IOLEvents(j).code = DEvent.EventCode Then
                        PortEvent.Name = IOLEvents(j).Name
                        PortEvent.Description = IOLEvents(j).Description
                    End If
                Next
            End If
            '******************************

            If Not IsNothing(D) Then
                UcGeneric1.EventIndication(PortEvent)
                If Not IsNothing(D.DeviceType) AndAlso Not IsNothing(D.DeviceType.DeviceGUI) Then
                    ucIODI1.IOLEvent(PortEvent)
                End If
            End If
        End While
    End Sub

End Class
