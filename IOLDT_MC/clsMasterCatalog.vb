Imports IOLDT_C
Imports IOLDT_C.modCommon
Imports IOLDT_C.modCommNetProfile

'---------------------------------------------------------------------------------------------------------------
' Masterkatalog: die importierten Master-Beschreibungsdateien (*-IOLM1.3.xml) und ihre Bilder im Ordner
' vPathToMasters; Schlüssel "M_n" (n = Eintrag, beim Start nach Dateiname geordnet), der einzigen Variante "M_n_0".
' Ein gelöschter Eintrag fällt heraus; die folgenden rücken nach.
'---------------------------------------------------------------------------------------------------------------
Public Class clsMasterCatalog
    Inherits MasterCatalogBLInterface
    Implements CatalogUIInterface

    Public Shared vPathToMasters As String = PathUserData & "\Devices\IO-Link Master"
    Public Const FilePattern As String = "*-IOLM1.3.xml"
    Private Masters As New List(Of clsMasterType)

    Public Sub New()
        My.Computer.FileSystem.CreateDirectory(vPathToMasters)
        Dim Names = My.Computer.FileSystem.GetFiles(vPathToMasters, FileIO.SearchOption.SearchTopLevelOnly, FilePattern).Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f)
        For Each Name As String In Names
            Dim MT As clsMasterType = clsMasterType.Read(vPathToMasters & "\" & Name)
            If Not IsNothing(MT) Then Masters.Add(MT)
        Next
    End Sub

    Private Function Entry(ByVal Key As String) As clsMasterType
        If Mid(Key, 1, 2) <> "M_" Then Return Nothing
        Dim n As Integer = CInt(Val(Mid(Key, 3)))
        If n < 0 Or n >= Masters.Count Then Return Nothing
        Return Masters(n)
    End Function

    ''' <summary>
    ''' A master type on PROFINET or PROFIBUS is listed under the TCI keys, so adding or removing one
    ''' needs the TCI registration updated.
    ''' </summary>
    Private Shared Function TCIUpdate(ByVal MT As clsMasterType) As Boolean
        Return MT.FieldbusInterface.type = eFBCommNetProfile.PROFINET Or MT.FieldbusInterface.type = eFBCommNetProfile.PROFIBUS
    End Function

    ''' <summary>
    ''' Copies each master description file with its images into the catalog; a file of the same
    ''' name is replaced and keeps its key. Returns XMLContentError for a file that is no master
    ''' description, UpdateRequired when the TCI registration must follow, else NoError.
    ''' </summary>
    Public Function ImportDeviceTypes(ByVal Path As String, ByVal Range As CatalogUIInterface.eRange, Optional ByVal DDFile As String = "") As clsErr.Code Implements CatalogUIInterface.ImportDeviceTypes
        Dim Result As clsErr.Code = clsErr.Code.NoError
        For Each File In CatalogFiles(Path, Range, DDFile, FilePattern)
            If Not My.Computer.FileSystem.FileExists(File) Then Return clsErr.Code.FileNotFound
            Dim MT As clsMasterType = clsMasterType.Read(File)
            If IsNothing(MT) Then Return clsErr.Code.XMLContentError
            My.Computer.FileSystem.CopyFile(File, vPathToMasters & "\" & MT.FileName, True)
            Dim Description As String = My.Computer.FileSystem.ReadAllText(File)
            For Each Image In {"vendorLogo", "devicePicture", "logo"}
                Dim m = Text.RegularExpressions.Regex.Match(Description, Image & "=""([^""]+)""")
                If m.Success AndAlso My.Computer.FileSystem.FileExists(GetPathWithSlash(File) & m.Groups(1).Value) Then
                    My.Computer.FileSystem.CopyFile(GetPathWithSlash(File) & m.Groups(1).Value, vPathToMasters & "\" & m.Groups(1).Value, True)
                End If
            Next
            Dim ix As Integer = Masters.FindIndex(Function(x) x.FileName = MT.FileName)
            If ix >= 0 Then Masters(ix) = MT Else Masters.Add(MT)
            If TCIUpdate(MT) Then Result = clsErr.Code.UpdateRequired
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Removes the type and its description file; True when the TCI registration must follow.
    ''' </summary>
    Public Function DeleteDeviceType(ByVal Key As String) As Boolean Implements CatalogUIInterface.DeleteDeviceType
        Dim MT As clsMasterType = Entry(Key)
        If IsNothing(MT) Then Return False
        Masters.Remove(MT)
        If My.Computer.FileSystem.FileExists(vPathToMasters & "\" & MT.FileName) Then My.Computer.FileSystem.DeleteFile(vPathToMasters & "\" & MT.FileName)
        Return TCIUpdate(MT)
    End Function

    Public Function GetCatalogInfoDeviceType(ByRef NextKey As String) As CatalogUIInterface.clsCatalogInfo Implements CatalogUIInterface.GetCatalogInfoDeviceType
        Dim MT As clsMasterType = Entry(NextKey)
        Dim n As Integer = CInt(Val(Mid(NextKey, 3)))
        NextKey = If(n + 1 < Masters.Count, "M_" & (n + 1), "")
        If IsNothing(MT) Then Return Nothing
        Dim FB As New clsFBCommNetProfile(MT.FieldbusInterface.type)
        Return New CatalogUIInterface.clsCatalogInfo With {.VendorName = MT.DeviceIdentity.vendorName, .DeviceName = MT.GetDeviceName,
            .CommNetworkProfile = FB.Text, .CommNetworkProfileRevisionId = MT.IOLINK_Revision, .FBCommNetworkProfile = FB,
            .StandAloneModeSupported = MT.StandAloneModeSupported,
            .DeviceVariant = {New CatalogUIInterface.clsVariant With {.Name = MT.GetDeviceName, .Picture = MT.DeviceIdentity.devicePicture}}}
    End Function

    Public Overrides Function GetMasterType(ByVal VendorID As Integer, ByVal DeviceID As Integer) As clsMasterType
        Return Masters.FirstOrDefault(Function(x) x.DeviceIdentity.vendorId = VendorID AndAlso x.DeviceIdentity.deviceId = DeviceID)
    End Function

    Public Overrides Function GetMasterType(ByVal catalogKey As String) As clsMasterType
        Return Entry(catalogKey)
    End Function
End Class
