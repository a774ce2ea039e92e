Imports System.Drawing

Public Interface CatalogUIInterface
    Enum eRange
        FromFile
        FromDir
        FromDirAndSubDir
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
    End Class

    Function ImportDeviceTypes(ByVal Path As String, ByVal Range As eRange, Optional ByVal DDFile As String = "") As clsErr.Code
    Sub DeleteDeviceType(ByVal Key As String)
    Function GetCatalogInfoDeviceType(ByRef NextKey As String) As clsCatalogInfo
End Interface
