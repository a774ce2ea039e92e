Imports IOLDT_C
Imports IOLDT_C.modCommon

'---------------------------------------------------------------------------------------------------------------
' Gerätekatalog: die importierten IODD-Dateien und ihre Bilder im Ordner vPathToDevices
'
' Schlüssel "D_n" (n = Eintrag, beim Start nach Dateiname geordnet), Varianten "D_n_v". Ein gelöschter Eintrag
' fällt heraus; die folgenden rücken nach, so dass der Katalog ohne Lücke bis zum letzten gelesen wird.
'---------------------------------------------------------------------------------------------------------------
Public Class clsDeviceCatalog
    Inherits DeviceCatalogBLInterface
    Implements CatalogUIInterface

    Public Class clsDeviceT
        Public IODD As New clsIODD
    End Class

    ''' <summary>
    ''' IO-Link standard variables, error types, events and unit codes, in IODD form, next to the program.
    ''' </summary>
    Public Const StdDefinitionsFile As String = "IODD-StandardDefinitions1.1.xml"

    Public IODDLanguage As clsText.e_Language = Texts.Language
    Private Devices As New List(Of clsDeviceT)
    Private Std As clsIODD = Nothing
    Private Units As New Dictionary(Of String, String)

    ''' <summary>
    ''' Makes sure the device folder exists before it is scanned, so the GetFiles call below has a
    ''' folder to list even on the first start.
    ''' </summary>
    Public Sub New()
        My.Computer.FileSystem.CreateDirectory(vPathToDevices)
        Dim StdFile As String = My.Application.Info.DirectoryPath & "\" & StdDefinitionsFile
        Dim S As New clsIODD
        ' Std and Units are filled only when the standard definitions read without error;
        ' otherwise Std stays Nothing and Units stays empty for every type this catalog builds.
        If S.ReadIODD(StdFile, True) = clsErr.Code.NoError Then
            Std = S
            Dim x As String = My.Computer.FileSystem.ReadAllText(StdFile)
            ' Unit codes and abbreviations are taken from the raw XML text, one pair per Unit
            ' element; a later element with the same code overwrites the earlier one.
            For i As Integer = 0 To xLib.XmlGetNumberOfElements(x, "IODevice\UnitCollection\Unit") - 1
                Units(xLib.XmlGetValue(x, "IODevice\UnitCollection\Unit(" & i & ")", "code")) = xLib.XmlGetValue(x, "IODevice\UnitCollection\Unit(" & i & ")", "abbr")
            Next
        End If
        ' Only top-level *.xml files are listed, sorted by file name, so the same folder contents
        ' give the same "D_n" keys on every start.
        Dim Names = My.Computer.FileSystem.GetFiles(vPathToDevices, FileIO.SearchOption.SearchTopLevelOnly, "*.xml").Select(Function(f) IO.Path.GetFileName(f)).OrderBy(Function(f) f)
        For Each Name As String In Names
            Dim d As New clsDeviceT
            ' A file that fails to read is skipped and gets no key, so n counts only readable
            ' files.
            If d.IODD.ReadIODD(vPathToDevices & "\" & Name, False) = clsErr.Code.NoError Then Devices.Add(d)
        Next
    End Sub

    ''' <summary>
    ''' Resolves "D_n" to list position n via Val, which stops at the first non-digit: "D_3_1" gives
    ''' Val("3_1") = 3, so a variant key resolves to its type's entry. Keys without the "D_" prefix
    ''' or out of range give Nothing.
    ''' </summary>
    Private Function Entry(ByVal Key As String) As clsDeviceT
        If Mid(Key, 1, 2) <> "D_" Then Return Nothing
        Dim n As Integer = CInt(Val(Mid(Key, 3)))
        If n < 0 Or n >= Devices.Count Then Return Nothing
        Return Devices(n)
    End Function

    ''' <summary>
    ''' Entry 0 of AssociatedFiles is the IODD file itself, as ImportDeviceTypes copies it there;
    ''' entries are matched and reread by this name.
    ''' </summary>
    Private Function FileName(ByVal d As clsDeviceT) As String
        Return d.IODD.AssociatedFiles(0).Name
    End Function

    ''' <summary>
    ''' Reads each IODD in full (stamp CRC included) and copies it with the images it names into the
    ''' catalog. A file of the same name is replaced and keeps its key. Returns the first error, else NoError.
    ''' </summary>
    Public Function ImportDeviceTypes(ByVal Path As String, ByVal Range As CatalogUIInterface.eRange, Optional ByVal DDFile As String = "") As clsErr.Code Implements CatalogUIInterface.ImportDeviceTypes
        ' Result keeps only the first failing code; later failures do not overwrite it, and the
        ' readable files are still imported.
        Dim Result As clsErr.Code = clsErr.Code.NoError
        For Each File In CatalogFiles(Path, Range, DDFile, "*.xml")
            Dim d As New clsDeviceT
            ' A file that fails this read is neither copied nor added.
            Dim Code As clsErr.Code = d.IODD.ReadIODD(File, True)
            If Code <> clsErr.Code.NoError Then
                If Result = clsErr.Code.NoError Then Result = Code
                Continue For
            End If
            ' Associated files are looked for beside the source IODD: for "C:\in\dev.xml" naming
            ' "pic.png", "C:\in\pic.png" is copied into the catalog folder, overwriting any file
            ' of that name. Missing files are skipped.
            For i As Integer = 0 To d.IODD.AssociatedFiles.Length - 1
                Dim Source As String = GetPathWithSlash(File) & d.IODD.AssociatedFiles(i).Name
                ' Entry 0 is the IODD itself, so its source is the imported path as given.
                If i = 0 Then Source = File
                If My.Computer.FileSystem.FileExists(Source) Then
                    My.Computer.FileSystem.CopyFile(Source, vPathToDevices & "\" & d.IODD.AssociatedFiles(i).Name, True)
                End If
            Next
            ' The entry is reread from the catalog copy with the same read as at startup; the
            ' result of this read is not checked.
            Dim Imported As New clsDeviceT
            Imported.IODD.ReadIODD(vPathToDevices & "\" & FileName(d), False)
            ' A same-named file replaces the entry at its index, keeping its key; a new file is
            ' appended as "D_" & Count and is not placed in name order until the next start.
            Dim ix As Integer = Devices.FindIndex(Function(x) FileName(x) = FileName(d))
            If ix >= 0 Then Devices(ix) = Imported Else Devices.Add(Imported)
        Next
        Return Result
    End Function

    ''' <summary>
    ''' Removes the type and the files that no other type names.
    ''' </summary>
    Public Function DeleteDeviceType(ByVal Key As String) As Boolean Implements CatalogUIInterface.DeleteDeviceType
        Dim d As clsDeviceT = Entry(Key)
        If IsNothing(d) Then Return False
        ' Removed before the usage check, so its own file names do not count as still used; every
        ' later entry's key moves down by one.
        Devices.Remove(d)
        For Each f In d.IODD.AssociatedFiles
            ' A file, such as an image, is kept when any remaining type still names it.
            Dim Used As Boolean = Devices.Any(Function(x) x.IODD.AssociatedFiles.Any(Function(a) a.Name = f.Name))
            If Not Used AndAlso My.Computer.FileSystem.FileExists(vPathToDevices & "\" & f.Name) Then
                My.Computer.FileSystem.DeleteFile(vPathToDevices & "\" & f.Name)
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Catalog info of NextKey ("D_n"); NextKey becomes the following key, "" after the last.
    ''' </summary>
    Public Function GetCatalogInfoDeviceType(ByRef NextKey As String) As CatalogUIInterface.clsCatalogInfo Implements CatalogUIInterface.GetCatalogInfoDeviceType
        Dim d As clsDeviceT = Entry(NextKey)
        ' NextKey is advanced from n even when the key resolves to nothing. With three entries,
        ' "D_1" returns entry 1 and sets "D_2"; "D_2" sets ""; on an empty catalog "D_0" returns
        ' Nothing and sets "".
        Dim n As Integer = CInt(Val(Mid(NextKey, 3)))
        NextKey = If(n + 1 < Devices.Count, "D_" & (n + 1), "")
        If IsNothing(d) Then Return Nothing
        Dim Info As New CatalogUIInterface.clsCatalogInfo
        With d.IODD
            Info.VendorName = .ProfileBody.DeviceIdentity.vendorName
            Info.DeviceFamily = xLib.GetInternationalText(.ProfileBody.DeviceIdentity.DeviceFamily.textId, IODDLanguage, .ExternalTextCollection)
            Info.DeviceName = xLib.GetInternationalText(.ProfileBody.DeviceIdentity.DeviceName.textId, IODDLanguage, .ExternalTextCollection)
            Info.IOLCommNetworkProfile = .IOLCommNetProfile
            Info.CommNetworkProfile = .IOLCommNetProfile.Text
            Info.CommNetworkProfileRevisionId = .IOLCommNetProfile.IOLRevTxt
            ' A missing variant collection becomes an empty array, giving an empty DeviceVariant.
            Dim Variants = If(.ProfileBody.DeviceIdentity.DeviceVariantCollection, {})
            ' Variant names and descriptions are looked up in this entry's external texts, in
            ' IODDLanguage at the time of the call.
            Dim ETC = .ExternalTextCollection
            Info.DeviceVariant = Variants.Select(Function(v) New CatalogUIInterface.clsVariant With {
                .Name = xLib.GetInternationalText(v.Name.textId, IODDLanguage, ETC),
                .Description = xLib.GetInternationalText(v.Description.textId, IODDLanguage, ETC), .Picture = v.deviceSymbolImg}).ToArray
        End With
        Return Info
    End Function

    Public Overrides Function DeviceType(ByVal catalogKey As String, ByVal QuickScan As Boolean) As clsDeviceType
        Dim d As clsDeviceT = Entry(catalogKey)
        If IsNothing(d) Then Return Nothing
        ' The catalog holds each type as quick-scanned from its folder; only a full read goes to the file.
        Dim IODD As clsIODD = d.IODD
        ' A full read rereads the catalog copy; if that fails the caller gets Nothing, not the
        ' quick-scanned data.
        If Not QuickScan Then
            IODD = New clsIODD
            If IODD.ReadIODD(vPathToDevices & "\" & FileName(d), True) <> clsErr.Code.NoError Then Return Nothing
        End If
        ' The new type is given this catalog's Std and the same Units dictionary instance.
        Return New clsDeviceType(IODD, FileName(d), Std, Units, IODDLanguage)
    End Function

    Public Overrides Function GetCatalogKey(ByVal VendorID As Integer, ByVal DeviceID As Integer) As String
        ' The first entry in list order with both IDs wins; the key never carries a variant part.
        Dim ix As Integer = Devices.FindIndex(Function(d) d.IODD.ProfileBody.DeviceIdentity.vendorId = VendorID AndAlso d.IODD.ProfileBody.DeviceIdentity.deviceId = DeviceID)
        Return If(ix < 0, "", "D_" & ix)
    End Function

    Public Overrides ReadOnly Property StdEventCollection() As clsDeviceType.clsEvent()
        Get
            ' Built anew on each access from Std in the current IODDLanguage; empty when Std is
            ' Nothing.
            Return clsDeviceType.StdEventCollection(Std, IODDLanguage)
        End Get
    End Property

    Public Overrides ReadOnly Property StdErrorCollection() As clsDeviceType.clsErrorType()
        Get
            Return clsDeviceType.StdErrorCollection(Std, IODDLanguage)
        End Get
    End Property
End Class
