Imports System.Drawing

Public Interface CatalogUIInterface
    ''' <summary>
    ''' Selected and IODD share FromFile's value, so a Range compared with FromFile also matches
    ''' them; CatalogFiles relies on that to treat all three as one single file.
    ''' </summary>
    Enum eRange
        FromFile
        FromDir
        FromDirAndSubDir
        Selected = FromFile
        IODD = FromFile
    End Enum
    Class clsVariant
        Public Name As String = ""
        Public Description As String = ""
        Public Picture As Image = Nothing
    End Class
    Class clsCatalogInfo
        Public CommNetworkProfile As String = ""
        Public CommNetworkProfileRevisionId As String = ""
        Public VendorName As String = ""
        Public DeviceFamily As String = ""
        Public DeviceName As String = ""
        Public DeviceVariant() As clsVariant
        ''' <summary>
        ''' Both profile fields start as Nothing, so a reader must check each one before use.
        ''' </summary>
        Public IOLCommNetworkProfile As modCommNetProfile.clsIOLCommNetProfile = Nothing
        Public FBCommNetworkProfile As modCommNetProfile.clsFBCommNetProfile = Nothing
        Public StandAloneModeSupported As Boolean = True
    End Class

    Function ImportDeviceTypes(ByVal Path As String, ByVal Range As eRange, Optional ByVal DDFile As String = "") As clsErr.Code
    Function DeleteDeviceType(ByVal Key As String) As Boolean
    ''' <summary>
    ''' NextKey is passed ByRef, so an implementation can hand back the key for the following call.
    ''' </summary>
    Function GetCatalogInfoDeviceType(ByRef NextKey As String) As clsCatalogInfo
End Interface
