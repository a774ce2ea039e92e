Imports IOLDT_DC
Imports IOLDT_M
Imports IOLDT_MC

'---------------------------------------------------------------------------------------------------------------
' Projekt: die Master des Projekts unter ihren Schlüsseln. Ein Master-Schlüssel hat 14 Zeichen, beginnend mit dem
' 9 Zeichen langen Subnetz-Schlüssel "SUB_xx000" (xx = Kürzel des Feldbusses), z.B. "SUB_PN000_M001"
'---------------------------------------------------------------------------------------------------------------
Public Class clsProject
    Private ReadOnly Masters As New SortedList(Of String, Master_Interface)(StringComparer.Ordinal)
    Private ReadOnly DCtg_BL As DeviceCatalogBLInterface
    Private ReadOnly MCtg_BL As MasterCatalogBLInterface
    ''' <summary>True once the project differs from what was last saved.</summary>
    Public Changed As Boolean = False

    Public Sub New(ByVal DCtg_BL As DeviceCatalogBLInterface, ByVal MCtg_BL As MasterCatalogBLInterface)
        Me.DCtg_BL = DCtg_BL
        Me.MCtg_BL = MCtg_BL
    End Sub

    Public Function GetNbOfMasters() As Integer
        Return Masters.Count
    End Function

    Public Function GetMaster(ByVal Index As Integer) As Master_Interface
        Return Masters.Values(Index)
    End Function

    Public Function GetMaster(ByVal Key As String) As Master_Interface
        If IsNothing(Key) OrElse Not Masters.ContainsKey(Key) Then Return Nothing
        Return Masters(Key)
    End Function

    Public Function GetMasterKey(ByVal Index As Integer) As String
        Return Masters.Keys(Index)
    End Function

    ''' <summary>
    ''' Adds Master to subnet SubnetKey ("SUB_xx000") under the next free key; its ProjectId becomes the key.
    ''' </summary>
    Public Function AddMaster(ByVal SubnetKey As String, ByVal Master As Master_Interface) As String
        Dim n As Integer = 1
        While Masters.ContainsKey(SubnetKey & "_M" & Right("00" & n, 3))
            n += 1
        End While
        Dim Key As String = SubnetKey & "_M" & Right("00" & n, 3)
        Master.MasterInstanceData.ProjectId = Key
        Masters.Add(Key, Master)
        Changed = True
        Return Key
    End Function

    Public Sub RemoveMaster(ByVal Key As String)
        If Masters.Remove(Key) Then Changed = True
    End Sub

    ''' <summary>
    ''' Whether a catalog type ("D_n_v" device, "M_n_0" master) is used by a master or port device of the project.
    ''' </summary>
    Public Function isInUse(ByVal CatalogKey As String) As Boolean
        Select Case Mid(CatalogKey, 1, 2)
            Case "D_"
                Dim DT As clsDeviceType = DCtg_BL.DeviceType(CatalogKey, True)
                If IsNothing(DT) Then Return False
                For Each M In Masters.Values
                    For i As Integer = 0 To M.GetNbOfPorts - 1
                        Dim D = M.IOL_Master_Port(i).Device
                        If Not IsNothing(D) AndAlso Not IsNothing(D.DeviceType) AndAlso D.DeviceType.UsedIODD = DT.UsedIODD Then Return True
                    Next
                Next
            Case "M_"
                Dim MT As clsMasterType = MCtg_BL.GetMasterType(CatalogKey)
                If IsNothing(MT) Then Return False
                Return Masters.Values.Any(Function(M) M.MasterType.DeviceIdentity.vendorId = MT.DeviceIdentity.vendorId And M.MasterType.DeviceIdentity.deviceId = MT.DeviceIdentity.deviceId)
        End Select
        Return False
    End Function
End Class
