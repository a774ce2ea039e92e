''' <summary>
''' Converts between catalog tree node names and the codes they carry. GetNodeName writes a master
''' or device prefix, the device index and the variant index joined by underscores, and
''' GetCodesFromNode reads such a name back into an sNodeCodes value.
''' </summary>
Public Class ucCatalog_clsNodeKey
    Private Const MasterTypeKey As String = "M_"
    Private Const DeviceTypeKey As String = "D_"

    ''' <summary>
    ''' returns device and variant index from node name
    ''' </summary>
    ''' <remarks></remarks>
    Public Function GetCodesFromNode(ByVal NodeName As String) As sNodeCodes
        Dim Prefix As String = Mid(NodeName, 1, 2)
        Dim result As New sNodeCodes
        ' A prefix other than the two keys leaves DeviceType at its default, none.
        Select Case Prefix
            Case ucCatalog_clsNodeKey.MasterTypeKey
                result.DeviceType = eDeviceType.Master
            Case ucCatalog_clsNodeKey.DeviceTypeKey
                result.DeviceType = eDeviceType.Device
        End Select
        result.DeviceIndex = CInt(Val(Mid(NodeName, 3)))
        ' InStr counts from the third character, so adding 3 points just past the underscore. For
        ' "D_12_3" it finds 3, which gives position 6 and variant 3, while Val above stops at the
        ' underscore and gives device 12.
        Dim i As Integer = InStr(Mid(NodeName, 3), "_") + 3
        If i > 1 Then
            result.VariantIndex = CInt(Val(Mid(NodeName, i)))
        Else
            result.VariantIndex = 0
        End If
        Return result
    End Function

    ''' <summary>
    ''' returns node naming convention
    ''' </summary>
    ''' <remarks></remarks>
    Friend Function GetNodeName(ByVal DeviceType As eDeviceType, ByVal DeviceIndex As Integer, ByVal VariantIndex As Integer) As String
        Select Case DeviceType
            Case eDeviceType.Master
                Return MasterTypeKey & DeviceIndex & "_" & VariantIndex.ToString
            Case eDeviceType.Device
                Return DeviceTypeKey & DeviceIndex & "_" & VariantIndex.ToString
            Case Else
                Return Nothing
        End Select
    End Function

    Public Enum eDeviceType
        none
        Device
        Master
    End Enum

    Public Structure sNodeCodes
        Dim DeviceType As eDeviceType
        Dim DeviceIndex As Integer
        Dim VariantIndex As Integer
    End Structure

End Class
