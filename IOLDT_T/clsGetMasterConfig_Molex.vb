' Reads a device item's slot modules into the IO-Link port settings of one master in the project.
' Every port is first reset to digital input. Each module in slots 2 to 9 then sets an even port
' index, a port mode chosen by its identifier string, and settings parsed from its record data
' bytes. IO-Link modes take data storage, inspection level, vendor and device IDs, serial number
' and process data sizes from those bytes, while digital modes read a single byte. Each such port
' then gets a device object, found in the device catalog where the IDs allow, and is checked for
' data storage used without an inspection level.
Option Explicit On

Imports System.Text

Imports IOLDT_D
Imports IOLDT_D.Device_Interface
Imports IOLDT_C.modCommon
Imports IOLDT_CI
Imports IOLDT_IODI.iIODI
Imports ClsTPF
Imports IOLDT_M
''' <summary>
''' Has no fields, so each call works only on the project, catalog and device item passed to it.
''' </summary>
Public Class clsGetMasterConfig_Molex

    ''' <summary>
    ''' Finds the master by MKey in the project, overwrites its port settings from DeviceItem, and
    ''' returns 0 once every slot has been processed.
    ''' </summary>
    Public Function GetMasterConfig(ByRef Project As IOLDT_P.clsProject, ByRef DCtg_BL As IOLDT_DC.DeviceCatalogBLInterface, ByVal MKey As String, ByRef DeviceItem As ClsTPF.clsDeviceItem, ByVal EngTool As eEngineeringTool, ByVal Merge As Boolean) As Byte

        Dim MIDX As Integer
        Dim B As Integer
        Dim C As Integer
        Dim D As Integer
        Dim MInter As Master_Interface

        MInter = Project.GetMaster(MKey)
        ' B is the master's port count; with B = 0 the reset loop below does nothing.
        B = MInter.GetNbOfPorts

        'All Ports to SIO
        For C = 0 To B - 1
            ' The reset keeps every port not fed by a module in slots 2 to 9 in digital input
            ' mode, and that includes every odd index.
            MInter.IOL_Master_Port(C).PortMode = CI.eConfiguredMode.eCM_DI
        Next
        'Configured Ports
        For MIDX = 0 To DeviceItem.ModuleItem.Length - 1
            ' Only slots 2 to 9 map to ports; modules in any other slot are skipped.
            If DeviceItem.ModuleItem(MIDX).Slot >= 2 And DeviceItem.ModuleItem(MIDX).Slot <= 9 Then
                ' Two ports per slot step, e.g. slot 2 gives port 0, slot 5 gives port 6 and slot
                ' 9 gives port 14, so only even indexes are set.
                D = (DeviceItem.ModuleItem(MIDX).Slot - 2) * 2
                With DeviceItem.ModuleItem(MIDX)
                    ' Parsing reads record 0, so a module with no records logs an error and keeps
                    ' digital input mode, yet the device and check steps below still run on the
                    ' port's existing values.
                    If .RecordDataObject.Length >= 1 Then
                        ' Identifiers are compared as exact strings, so letter case and digit
                        ' count must match.
                        Select Case .IdentNumber
                            'Devices IoL-Devices
                            Case "0x10000020" 'Devices A-Coded
                                ' GetRDOIOL fills settings but never touches PortMode, so the mode
                                ' set here stays.
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_Class_B
                                GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                            Case "0x15000000" 'Devices A-Coded with 1 Byte input/output data
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
                                GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                            Case "0x14000000" 'Devices with 1 Byte OutputData
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
                                GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                                'Devices DIO
                            Case "0x10000000" 'Devices DI
                                ' Digital modes read only byte 4 of record 0 through GetRDOSIO;
                                ' IDs and inspection level keep their previous values.
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_DI
                                GetRDOSIO(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                            Case "0x10000010" 'Devices DO
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_DO
                                GetRDOSIO(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                                'Slaves IoL-Slaves
                            Case "0x11252980" 'FLUX_ESS_S80
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
                                GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))
                            Case "0x11243000" 'FLUX_PME_IOL
                                MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
                                GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))

                            Case Else
                                ' Mid takes the first six characters, so any identifier starting
                                ' "0x1400" that no case above matched is treated as 1-byte IO
                                ' data; "0x14000000" is matched earlier with the same result.
                                If Mid(.IdentNumber, 1, 6) = "0x1400" Then
                                    MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
                                    GetRDOIOL(MInter.IOL_Master_Port(D), DeviceItem.ModuleItem(MIDX))
                                Else
                                    ' Any other identifier leaves the port inactive and parses
                                    ' none of its record data.
                                    MInter.IOL_Master_Port(D).PortMode = CI.eConfiguredMode.eCM_Inactive
                                End If
                        End Select
                    Else
                        WriteLog("Get Master Config Belden: not expected nb of records", eWriteLog.eError)
                    End If
                    ' Runs for every slot in range whatever the mode, but builds a device only
                    ' when the port holds nonzero IDs and an inspection level other than no check.
                    GetSubModuleDevice(MInter, MInter.IOL_Master_Port(D), DCtg_BL, Project)
                    CheckSubModuleConfiguration(MInter.IOL_Master_Port(D))

                End With
            End If
        Next

        ' Set after the loop, so the clsDeviceCom objects built inside it read the CommRef the
        ' master held before this call.
        MInter.MasterInstanceData.UniqueDeviceIdentifier = DeviceItem.DeviceReference
        MInter.MasterInstanceData.CommRef = DeviceItem.DeviceCommReference

        Return CByte(0)
    End Function
    ''' <summary>
    ''' Reads byte 4 of record 0: value 1 gives PortModeDetails 2 and any other value gives 0;
    ''' record 0 needs at least five bytes.
    ''' </summary>
    Private Sub GetRDOSIO(ByRef IOLMP As Master_Interface.clsIOL_Master_Port, ByRef DIMI As ClsTPF.clsModuleItem)
        Dim CMD As Byte
        CMD = DIMI.RecordDataObject(0).Data(4)
        If CMD = &H1 Then
            IOLMP.PortModeDetails = 2
        Else
            IOLMP.PortModeDetails = 0
        End If
    End Sub
    ''' <summary>
    ''' Reads record 0 by fixed offsets: 4 to 5 vendor ID, 6 to 8 device ID, 9 input size, 10 output
    ''' size, 11 data storage, 12 inspection level; the level read as V1_1 also pulls a serial
    ''' number from record 2.
    ''' </summary>
    Private Sub GetRDOIOL(ByRef IOLMP As Master_Interface.clsIOL_Master_Port, ByRef DIMI As ClsTPF.clsModuleItem)
        Dim B() As Byte
        Dim V As String

        With DIMI.RecordDataObject(0)
            ' A byte above 4 matches no case and leaves DSconfigure unchanged; 4 maps to
            ' deactivated, as 0 does.
            Select Case .Data(11)
                Case 0
                    IOLMP.DSconfigure = CI.eDSConfigure.eDSC_Deactivated
                Case 1
                    IOLMP.DSconfigure = CI.eDSConfigure.eDSC_Upload
                Case 2
                    IOLMP.DSconfigure = CI.eDSConfigure.eDSC_Download
                Case 3
                    IOLMP.DSconfigure = CI.eDSConfigure.eDSC_Download_with_Autorestore
                Case 4 'Matching_Devices
                    IOLMP.DSconfigure = CI.eDSConfigure.eDSC_Deactivated
            End Select

            ' A byte above 2 leaves InspectionLevel unchanged, so the branch below then acts on
            ' the port's earlier level.
            Select Case .Data(12)
                Case 0 'No_Check
                    IOLMP.InspectionLevel = CI.eInspectionLevel.eIL_NoCheck
                Case 1 'Type_Compatible
                    IOLMP.InspectionLevel = CI.eInspectionLevel.eIL_TypeCompatible_V1_0
                Case 2 ' Identical_Devices
                    IOLMP.InspectionLevel = CI.eInspectionLevel.eIL_TypeCompatible_V1_1
            End Select

            ' The branch follows the level now on the port, not the raw byte, so an earlier level
            ' can select it.
            Select Case IOLMP.InspectionLevel
                Case CI.eInspectionLevel.eIL_TypeCompatible_V1_0
                    ' Big-endian, e.g. bytes 0x01 and 0x2C give 1*256 + 44 = 300.
                    IOLMP.ConfiguredVendorID = (CInt(.Data(4)) * 256 + CInt(.Data(5)))
                    ' Three bytes big-endian, e.g. 0x00, 0x01, 0x02 give 0 + 256 + 2 = 258.
                    IOLMP.ConfiguredDeviceID = (CInt(.Data(6)) * 256 * 256 + CInt(.Data(7)) * 256 + CInt(.Data(8)))

                Case CI.eInspectionLevel.eIL_TypeCompatible_V1_1
                    IOLMP.ConfiguredVendorID = (CInt(.Data(4)) * 256 + CInt(.Data(5)))
                    IOLMP.ConfiguredDeviceID = (CInt(.Data(6)) * 256 * 256 + CInt(.Data(7)) * 256 + CInt(.Data(8)))

                    'JIRA-4337
                    ReDim B(15)
                    ' Copies 16 bytes starting at offset 14 of record 2's data; record 2 must
                    ' exist and hold at least 30 bytes, or ConstrainedCopy throws.
                    Array.ConstrainedCopy(DIMI.RecordDataObject(2).Data, 14, B, 0, 16)
                    V = System.Text.Encoding.UTF8.GetString(B)
                    ' Cuts the text at the first null, e.g. "AB" followed by nulls becomes "AB";
                    ' with no null all 16 decoded bytes are kept.
                    If InStr(V, vbNullChar) > 0 Then
                        V = Mid(V, 1, (InStr(V, vbNullChar) - 1))
                    End If
                    IOLMP.ConfiguredSerialNumber = V

                Case Else
                    ' Zero IDs make GetSubModuleDevice skip device creation, since it needs both
                    ' IDs above zero.
                    IOLMP.ConfiguredVendorID = 0
                    IOLMP.ConfiguredDeviceID = 0
                    IOLMP.ConfiguredSerialNumber = ""
                    IOLMP.ConfiguredRevisionID = eIOLRevision.eIOLR_V1_1_0
            End Select
            ' Sizes come straight from bytes 9 and 10 in every inspection case.
            IOLMP.NbOfInputData = .Data(9)
            IOLMP.NbOfOutputData = .Data(10)
        End With

    End Sub
    ''' <summary>
    ''' Sets revision V1.1 and 1-byte IO data mode first, then sets input and output sizes by
    ''' submodule identifier; a few identifiers override the mode, and unknown ones get zero sizes
    ''' and inactive mode.
    ''' </summary>
    Private Sub GetSubModuleType(ByRef Port As Master_Interface.clsIOL_Master_Port, ByRef SubModuleItem As ClsTPF.clsSubmoduleItem)
        With Port
            .ConfiguredRevisionID = eIOLRevision.eIOLR_V1_1_0
            .PortMode = CI.eConfiguredMode.eCM_IOL_with_1byte_IOData
            Select Case SubModuleItem.IdentNumber
                'sensors
                Case "0x00000020" ' Gateway
                    .NbOfInputData = 0
                    .NbOfOutputData = 0
                    .PortMode = CI.eConfiguredMode.eCM_DI
                Case "0x00000021" 'GatewayDO
                    .NbOfInputData = 0
                    .NbOfOutputData = 0
                    .PortMode = CI.eConfiguredMode.eCM_DO
                Case "0x00000022" 'ArrayDO_X16_PNP16
                    .NbOfInputData = 0
                    .NbOfOutputData = 0
                    .PortMode = CI.eConfiguredMode.eCM_IOL_Class_A

                Case "0x00000023" 'ArrayDI_D0
                    .NbOfInputData = 1
                    .NbOfOutputData = 0
                Case "0x00000024" 'ArrayDI_P1
                    .NbOfInputData = 2
                    .NbOfOutputData = 0
                Case "0x00000025" 'ArrayDI_P2
                    .NbOfInputData = 3
                    .NbOfOutputData = 0
                Case "0x00000026" 'ArrayDI_P3
                    .NbOfInputData = 4
                    .NbOfOutputData = 0
                Case "0x00000027" 'ArrayDI_C1
                    .NbOfInputData = 8
                    .NbOfOutputData = 0
                Case "0x00000028" 'ArrayDI_C2
                    .NbOfInputData = 16
                    .NbOfOutputData = 0
                Case "0x00000029" 'ArrayDI_C3
                    .NbOfInputData = 24
                    .NbOfOutputData = 0
                Case "0x0000002A" 'ArrayDI_C4
                    .NbOfInputData = 32
                    .NbOfOutputData = 0

                Case "0x0000002B" 'ArrayDO_D0
                    .NbOfInputData = 0
                    .NbOfOutputData = 1
                Case "0x0000002C" 'ArrayDO_P1
                    .NbOfInputData = 0
                    .NbOfOutputData = 2
                Case "0x0000002D" 'ArrayDO_P2
                    .NbOfInputData = 0
                    .NbOfOutputData = 3
                Case "0x0000002E" 'ArrayDO_P3
                    .NbOfInputData = 0
                    .NbOfOutputData = 4
                Case "0x0000002F" 'ArrayDO_C1
                    .NbOfInputData = 0
                    .NbOfOutputData = 8
                Case "0x00000030" 'ArrayDO_C2
                    .NbOfInputData = 0
                    .NbOfOutputData = 16
                Case "0x00000031" 'ArrayDO_C3
                    .NbOfInputData = 0
                    .NbOfOutputData = 24
                Case "0x00000032" 'ArrayDO_C4
                    .NbOfInputData = 0
                    .NbOfOutputData = 32

                Case "0x00000033" 'ArrayDIDO_D0_D0
                    .NbOfInputData = 1
                    .NbOfOutputData = 1
                Case "0x00000034" 'ArrayDIDO_P1_P1
                    .NbOfInputData = 2
                    .NbOfOutputData = 2
                Case "0x00000035" 'ArrayDIDO_P2_P2
                    .NbOfInputData = 3
                    .NbOfOutputData = 3
                Case "0x00000036" 'ArrayDIDO_P3_P3
                    .NbOfInputData = 4
                    .NbOfOutputData = 4
                Case "0x00000037" 'ArrayDIDO_C1_C1
                    .NbOfInputData = 8
                    .NbOfOutputData = 8
                Case "0x00000038" 'ArrayDIDO_C2_C2
                    .NbOfInputData = 16
                    .NbOfOutputData = 16
                Case "0x00000039" 'ArrayDIDO_C3_C3
                    .NbOfInputData = 24
                    .NbOfOutputData = 24
                Case "0x0000003A" 'ArrayDIDO_C4_C4
                    .NbOfInputData = 32
                    .NbOfOutputData = 32

                Case "0x0000003B" 'ArrayDIDO_P3_D0
                    .NbOfInputData = 4
                    .NbOfOutputData = 1
                Case "0x0000003C" 'ArrayDIDO_D0_P3
                    .NbOfInputData = 1
                    .NbOfOutputData = 4
                Case "0x0000003D" 'ArrayDIDO_C1_P1
                    .NbOfInputData = 8
                    .NbOfOutputData = 2
                Case "0x0000003E" 'ArrayDIDO_P1_C1
                    .NbOfInputData = 2
                    .NbOfOutputData = 8
                Case "0x0000003F" 'ArrayDIDO_C4_P3
                    .NbOfInputData = 32
                    .NbOfOutputData = 4
                Case "0x00000040" 'ArrayDIDO_P3_C4
                    .NbOfInputData = 4
                    .NbOfOutputData = 32
                Case "0x00000069" 'Hub16Ports
                    .NbOfInputData = 0
                    .NbOfOutputData = 0
                    .PortMode = CI.eConfiguredMode.eCM_Inactive
                ' Zeroing both sizes here means no sizes from earlier settings stay on an unknown
                ' submodule.
                Case Else
                    .NbOfInputData = 0
                    .NbOfOutputData = 0
                    .PortMode = CI.eConfiguredMode.eCM_Inactive
            End Select
        End With
    End Sub
    Private Sub GetSubModuleDevice(ByRef IOLM As Master_Interface, ByRef Port As Master_Interface.clsIOL_Master_Port, ByRef DCtg_BL As IOLDT_DC.DeviceCatalogBLInterface, ByRef Project As IOLDT_P.clsProject)

        Dim SDCI As Device_Comm_Interface
        Dim SM As clsDeviceCom
        Dim VD As IOLDT_DC.clsDeviceType
        Dim tDevice As Device_Interface.clsGenericDevice
        Dim MD As Device_Interface.clsMyMaster


        ' VB's And evaluates all three terms; a device is built only with both IDs positive and a
        ' level other than no check.
        If Not (Port.InspectionLevel = CI.eInspectionLevel.eIL_NoCheck) And Port.ConfiguredDeviceID > 0 And Port.ConfiguredVendorID > 0 Then

            ' Holds the master's project ID, device name and the port's naming, and is handed to
            ' the device object created below.
            MD = New Device_Interface.clsMyMaster(IOLM.MasterInstanceData.ProjectId, "", IOLM.MasterType.GetDeviceName, Port.PortName, Port.PinName, Port.id)
            ' Port.id goes through CUInt, so it has to be non-negative.
            SM = New clsDeviceCom(Port, IOLM.MCI, IOLM.MasterInstanceData.CommRef, CUInt(Port.id))
            SDCI = SM

            ' With data storage on, only the V1.1 catalog entry is looked up, and the revision
            ' becomes V1.1 even if no entry is found.
            If CInt(Port.DSconfigure) <> 0 Then
                VD = DCtg_BL.DeviceType(CType(Port.ConfiguredVendorID, UInt16), CType(Port.ConfiguredDeviceID, UInt32), eIOLRevision.eIOLR_V1_1_0)
                Port.ConfiguredRevisionID = eIOLRevision.eIOLR_V1_1_0
            Else
                ' Without data storage, V1.1 is tried first, then V1.0; a found entry's profile
                ' sets the revision, and if neither is found the revision stays as it was.
                VD = DCtg_BL.DeviceType(CType(Port.ConfiguredVendorID, UInt16), CType(Port.ConfiguredDeviceID, UInt32), eIOLRevision.eIOLR_V1_1_0)
                If IsNothing(VD) Then
                    VD = DCtg_BL.DeviceType(CType(Port.ConfiguredVendorID, UInt16), CType(Port.ConfiguredDeviceID, UInt32), eIOLRevision.eIOLR_V1_0_0)
                End If
                If Not IsNothing(VD) Then
                    Port.ConfiguredRevisionID = VD.IOLCommNetProfile.IOLRevision
                End If
            End If
            ' A catalog match builds the device from the catalog type and selects variant 0.
            If Not IsNothing(VD) Then
                Port.Device = New clsDevice(VD, Nothing, 0, SDCI, eUserRole.eUR_Analyser, Project.Language, MD, DCtg_BL.StdEventCollection, DCtg_BL.StdErrorCollection)
                Port.SelectedVariantIndex = 0

            Else  'if a sensor based on AL1349 has been inserted
                ' With no catalog match, a generic device keeps only the IDs and revision with an
                ' empty product ID, and variant index -1 marks that no catalog variant exists.
                tDevice = New Device_Interface.clsGenericDevice
                tDevice.vendorId = Port.ConfiguredVendorID
                tDevice.deviceId = Port.ConfiguredDeviceID

                tDevice.productId = ""
                tDevice.revisionId = Port.ConfiguredRevisionID 'JIRA30 #iB

                Port.Device = New clsDevice(Nothing, tDevice, 0, SDCI, eUserRole.eUR_Analyser, Project.Language, MD, DCtg_BL.StdEventCollection, DCtg_BL.StdErrorCollection)
                Port.SelectedVariantIndex = -1

            End If

        End If
    End Sub
    Private Sub CheckSubModuleConfiguration(ByRef Port As Master_Interface.clsIOL_Master_Port)
        Dim S(5) As String
        ' Warns when data storage is on while the level is no check; GetSubModuleDevice skips such
        ' ports, so they get no device object either.
        If Not (CInt(Port.DSconfigure) = 0) And Port.InspectionLevel = CI.eInspectionLevel.eIL_NoCheck Then
            S(0) = msg("msgIOLMSettings", "Warning: It's not allowed to use data storage without inspection level at port ")
            S(1) = Port.PortName
            S(2) = "|"
            S(3) = Port.PinName
            S(4) = vbCrLf
            S(5) = msg("msgIOLMSettings2", "Please change configuration in 'HW Config' of the PLC tool")
            ' The modal box blocks until closed and appears once for each offending port
            ' processed.
            MsgBox(S(0) & S(1) & S(2) & S(3) & S(4) & S(5), MsgBoxStyle.Exclamation, cTitel)
        End If
    End Sub

End Class
