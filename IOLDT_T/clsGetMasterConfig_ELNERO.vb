' Builds the port setup of one master in the project from the module items of a device item. Every
' port is first reset, and then each module item whose slot falls inside the master's port range
' sets up port slot−1 according to its IdentNumber string. A module item can make the port empty,
' digital, or IO-Link with a fixed data length. For IO-Link ports, SetPort decodes the first
' record data object through clsPortConfig. It maps the decoded mode to inspection level, revision
' and data storage settings. The function returns 0 on its only path, and it does not read
' DCtg_BL, EngTool or Merge.
Imports IOLDT_M
Imports IOLDT_CI
Imports IOLDT_IODI
Imports IOLDT_DC
Imports IOLDT_P
Imports ClsTPF

Public Class clsGetMasterConfig_ELNERO

    Public Function GetMasterConfig(ByRef Project As clsProject, ByRef DCtg_BL As DeviceCatalogBLInterface, ByVal MKey As String, ByRef DeviceItem As clsDeviceItem, ByVal EngTool As eEngineeringTool, ByVal Merge As Boolean) As Byte

        Dim a As IOLDT_M.Master_Interface = Project.GetMaster(MKey)
        Dim nbOfMPorts As Integer = a.GetNbOfPorts

        'Ports vorinitialisieren
        For i = 0 To nbOfMPorts - 1 Step 1
            ' Ports that no module item names keep this _noPort value, which is a different member
            ' from the noPort set for an empty-slot item.
            a.IOL_Master_Port(i).PortMode = CI.eConfiguredMode._noPort
        Next
        'Projekt konfigurieren über ModuleItems
        For i = 0 To DeviceItem.ModuleItem.Length - 1
            ' Slots are 1-based, so slot 1 sets up port index 0; items with a slot of 0 or above
            ' nbOfMPorts are skipped.
            If DeviceItem.ModuleItem(i).Slot >= 1 And DeviceItem.ModuleItem(i).Slot <= nbOfMPorts Then
                With a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1)
                    ' An IdentNumber not listed here leaves the port at _noPort. For example,
                    ' "0x00000808" gives 8 input and 8 output data.
                    Select Case DeviceItem.ModuleItem(i).IdentNumber
                        Case "0x00000003" 'noport Empty
                            .PortMode = CI.eConfiguredMode.noPort
                            .PortModeDetails = 0
                        Case "0x00000004" 'digital Port
                            .PortMode = CI.eConfiguredMode.digitalPort
                            .PortModeDetails = 0
                        Case "0x00000202" 'IOL Port DI
                            ' SetPort reads RDO(0), so each IO-Link module item needs at least one
                            ' record data object.
                            SetPort(2, a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1), DeviceItem.ModuleItem(i).RecordDataObject)
                        Case "0x00000404" 'IOL Port DI
                            SetPort(4, a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1), DeviceItem.ModuleItem(i).RecordDataObject)
                        Case "0x00000808" 'IOL Port DI
                            SetPort(8, a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1), DeviceItem.ModuleItem(i).RecordDataObject)
                        Case "0x00001010" 'IOL Port DI
                            SetPort(16, a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1), DeviceItem.ModuleItem(i).RecordDataObject)
                        Case "0x00002020" 'IOL Port DI
                            SetPort(32, a.IOL_Master_Port(DeviceItem.ModuleItem(i).Slot - 1), DeviceItem.ModuleItem(i).RecordDataObject)
                    End Select
                End With
            End If
        Next

        Return 0
    End Function
    'wir muessen die konfig umrechnen
    Private Sub SetPort(ByVal nbIOData As Integer, ByRef port As IOLDT_M.Master_Interface.clsIOL_Master_Port, ByRef RDO() As clsRecordDataObject)
        With port
            .PortMode = CI.eConfiguredMode.IOLPort
            ' Input and output lengths are always set to the same value.
            .NbOfInputData = nbIOData
            .NbOfOutputData = nbIOData
            Dim p As New clsPortConfig
            ' Assigning data runs the setter that decodes Mode, VendorID and DeviceID, so this
            ' must come before those fields are read.
            p.data = RDO(0).Data
            .ConfiguredDeviceID = p.DeviceID
            .ConfiguredVendorID = p.VendorID
            ' A mode byte above 4 matches no case and leaves inspection level, revision and data
            ' storage as they were. noValidation sets no revision.
            Select Case p.Mode
                Case ePortMode.noValidation
                    .InspectionLevel = CI.eInspectionLevel.NO_CHECK
                    .DSconfigure = CI.eDSConfigure.No_PARA_UPLOAD
                Case ePortMode.Validation10
                    .InspectionLevel = CI.eInspectionLevel.CHECK_COMPATIBLE
                    .ConfiguredRevisionID = iIODI.eIOLRevision.V10
                    .DSconfigure = CI.eDSConfigure.No_PARA_UPLOAD
                Case ePortMode.Validation11
                    .InspectionLevel = CI.eInspectionLevel.CHECK_COMPATIBLE
                    .ConfiguredRevisionID = iIODI.eIOLRevision.V11
                    .DSconfigure = CI.eDSConfigure.No_PARA_UPLOAD
                Case ePortMode.Validation11DSON
                    .InspectionLevel = CI.eInspectionLevel.CHECK_COMPATIBLE
                    .ConfiguredRevisionID = iIODI.eIOLRevision.V11
                    .DSconfigure = CI.eDSConfigure.PARA_UPLOAD_DOWNLOAD
                Case ePortMode.Validation11DSDL
                    .InspectionLevel = CI.eInspectionLevel.CHECK_COMPATIBLE
                    .ConfiguredRevisionID = iIODI.eIOLRevision.V11
                    .DSconfigure = CI.eDSConfigure.PARA_DOWNLOAD
            End Select
            .ConfiguredSerialNumber = ""
        End With
    End Sub

    Private Class clsPortConfig
        Private vData() As Byte
        Public Property data() As Byte()
            Get
                Return vData
            End Get
            Set(ByVal value As Byte())
                vData = value
                ' Pads a shorter array with zero bytes to seven entries (indices 0 to 6) or cuts
                ' off a longer one, so the indexed reads below stay in range.
                ReDim Preserve vData(6)
                Mode = vData(0)
                ' Bytes 1–2 form the vendor ID high byte first, and byte 3 is skipped. Bytes 4–6
                ' form the device ID. For example, bytes 4, 5, 6 = 1, 2, 3 give 65536 + 512 + 3 =
                ' 66051.
                VendorID = (vData(1) * 256 + vData(2))
                DeviceID = (vData(4) * 256 * 256 + vData(5) * 256 + vData(6))
            End Set
        End Property
        Public Mode As ePortMode
        Public VendorID As Integer
        Public DeviceID As Integer
    End Class
    ''' <summary>
    ''' Members take the values 0 to 4 in this order, and byte 0 of the port data is matched against
    ''' them.
    ''' </summary>
    Private Enum ePortMode
        noValidation
        Validation10
        Validation11
        Validation11DSON
        Validation11DSDL
    End Enum
End Class
