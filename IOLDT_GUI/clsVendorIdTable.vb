' Builds a vendor list from the Vendor_ID_Table.xml file in the application's directory when the
' object is created. ReadVendorIdTable checks the root namespace, then fills one clsVendor per
' Manufacturer element. The constructor then reorders the list by vendor name, and VendorIdTable
' exposes the resulting array.
Imports IOLDT_C

Public Class clsVendorIdTable
    ''' <summary>
    ''' Starts as a zero-length array, so VendorIdTable returns an empty array when the file is
    ''' absent or rejected.
    ''' </summary>
    Private vVendor(-1) As clsVendor

    Public Class clsVendor
        Implements IComparable
        Public VendorId As Integer = 0
        Public VendorName As String = ""
        Public web_url As String = ""
        Public hotline_call As String = ""

        ''' <summary>
        ''' Orders vendors by VendorId; obj must be a clsVendor or the cast fails.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo
            Return VendorId.CompareTo(CType(obj, clsVendor).VendorId)
        End Function
    End Class

    Public Sub New()
        Dim VIDTAB As String = My.Application.Info.DirectoryPath & "\Vendor_ID_Table.xml"
        If My.Computer.FileSystem.FileExists(VIDTAB) Then
            ReadVendorIdTable(VIDTAB)

            ' Builds a parallel key array of names; Array.Sort(keys, items) reorders vVendor to
            ' match the sorted names, so CompareTo is not used here.
            Dim sVendorName(vVendor.Length - 1) As String
            For i = 0 To vVendor.Length - 1
                sVendorName(i) = vVendor(i).VendorName
            Next
            System.Array.Sort(sVendorName, vVendor)     'sort vendors ascending on their name

        End If

    End Sub

    Public ReadOnly Property VendorIdTable() As clsVendor()
        Get
            VendorIdTable = vVendor
        End Get
    End Property

    Private Version As String
    Private ReleaseDate As String

    Private Function ReadVendorIdTable(ByVal VIDTAB As String) As Boolean
        Dim anz As Integer
        Dim Path As String

        If My.Computer.FileSystem.FileExists(VIDTAB) = False Then Return False
        Dim Content As String = My.Computer.FileSystem.ReadAllText(VIDTAB)
        Path = "Man_ID_Table"
        Dim ns As String = xLib.XmlGetValue(Content, Path, "xmlns")
        ' A foreign namespace returns False early and leaves vVendor empty.
        If ns <> "http://www.profibus.com/IM/2003/11/Man_ID" Then Return False
        Path = "Man_ID_Table\doc:DocumentInfo"
        Version = xLib.XmlGetValue(Content, Path, "Version")
        ReleaseDate = xLib.XmlGetValue(Content, Path, "ReleaseDate")

        Path = "Man_ID_Table\Manufacturer"
        anz = xLib.XmlGetNumberOfElements(Content, Path)
        ' With three Manufacturer elements, anz is 3, giving indices 0 to 2 and paths such as
        ' Manufacturer(0); anz of 0 yields an empty array.
        ReDim vVendor(anz - 1)
        For i = 0 To anz - 1
            vVendor(i) = New clsVendor
            ' Val yields 0 for a missing or non-numeric ID.
            vVendor(i).VendorId = Val(xLib.XmlGetValue(Content, Path + "(" & i & ")", "ID"))
            vVendor(i).VendorName = xLib.XmlGetValue(Content, Path + "(" & i & ")\ManufacturerInfo\ManufacturerName", "")

            vVendor(i).web_url = xLib.XmlFindValue(Content, Path + "(" & i & ")\ManufacturerInfo\Info", "Tag", "web_url", "URI")
            vVendor(i).hotline_call = xLib.XmlFindValue(Content, Path + "(" & i & ")\ManufacturerInfo\Info", "Tag", "hotline_call", "URI")
        Next
        Return True
    End Function

End Class
