' Fetches the master for MKey and reads its port count, then returns 0 without changing the
' project; the other parameters are not read.
Imports IOLDT_M
Imports IOLDT_CI
Imports IOLDT_IODI
Imports IOLDT_DC
Imports IOLDT_P
Imports ClsTPF

Public Class clsGetMasterConfig_Siemens
    Public Function GetMasterConfig(ByRef Project As clsProject, ByRef DCtg_BL As DeviceCatalogBLInterface, ByVal MKey As String, ByRef DeviceItem As clsDeviceItem, ByVal EngTool As eEngineeringTool, ByVal Merge As Boolean) As Byte

        Dim a As IOLDT_M.Master_Interface = Project.GetMaster(MKey)
        Dim nbOfMPorts As Integer = a.GetNbOfPorts
        Return 0
    End Function

End Class
