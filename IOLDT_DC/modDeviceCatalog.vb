Imports IOLDT_C.modCommon

Public Module modDeviceCatalog
    ''' <summary>
    ''' Folder of the device catalog: the imported IODD files and their images.
    ''' </summary>
    Public vPathToDevices As String = PathUserData & "\Devices\IO-Link"
End Module
