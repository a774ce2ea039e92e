Imports IOLDT_C
Imports IOLDT_IODI

Friend Class ucCatalog_clsImport
    Private vParent As ucCatalog

    Public Sub New(ByRef Parent As ucCatalog)
        vParent = Parent
    End Sub

    ''' <summary>
    ''' shows frmImportIODD
    ''' </summary>
    ''' <param name="DCtg_UI">referenc to Device Data Catalog. Imported DD's are added to this catalog</param>
    ''' <param name="UIInfo">UI Infos for Ctg</param>
    ''' <param name="VID">Vendor ID if apropreate</param>
    ''' <param name="DID">Device ID if apropreate</param>
    ''' <param name="RID">IOL Revision ID if apropreate</param>
    ''' <remarks></remarks>
    Public Sub Import_IODD(ByRef DCtg_UI As IOLDT_C.CatalogUIInterface, ByRef UIInfo As ucCatalog_clsUIInfo, Optional ByVal VID As Integer = 0, Optional ByVal DID As Integer = 0, Optional ByVal RID As IOLDT_IODI.iIODI.eIOLRevision = iIODI.eIOLRevision.RevUnknown)

        Dim frm As New frmImportIODD
            frm.open(DCtg_UI, vParent, VID, DID, RID)
            frm.ShowDialog()
            frm.Dispose()

    End Sub

    ''' <summary>
    ''' shows filedialog for Master DD selection
    ''' </summary>
    ''' <param name="MCtg_UI">referenc to Master Data Catalog. Imported DD's are added to this catalog</param>
    ''' <param name="UIInfo">UI Infos for Ctg</param>
    ''' <remarks></remarks>
    Public Function Import_IOLM(ByRef MCtg_UI As IOLDT_C.CatalogUIInterface, ByRef UIInfo As ucCatalog_clsUIInfo) As eImport_IOLM
        Dim strMtch As String = ""
        Dim foundTCI As Boolean = False
        For Each sMt As IOLDT_C.cls1.clsSupportedMaster In Custom.AddIn.C9
            If sMt.VendorID = "" Then
                foundTCI = True
                Exit For
            End If
        Next
        If foundTCI = False Then
            For i As Integer = 0 To Custom.AddIn.C3.Length - 1
                Select Case Custom.AddIn.C3(i)
                    Case " ", "_", "-"
                        Exit For
                    Case Else
                        strMtch &= Custom.AddIn.C3(i)
                End Select
            Next
        End If

        Dim ofd As New OpenFileDialog
        ofd.Title = msg("ImportIOLM", "Import IO Master DD")
        ofd.Filter = "IO Master Description|" & strMtch & "*-IOLM1.3.xml"
        ofd.Multiselect = True
        ofd.InitialDirectory = vParent.vIni.LastPathIOLMImport
        ofd.ShowDialog()
        If ofd.FileName <> "" Then
            vParent.vIni.LastPathIOLMImport = GetPath(ofd.FileName)
            Dim ofn() As String = ofd.FileNames

            vParent.Cursor = Cursors.WaitCursor
            Dim TCIupdateRequired As Boolean = False
            For i As Integer = 0 To ofn.Length - 1
                Dim ErrCode As IOLDT_C.clsErr.Code = MCtg_UI.ImportDeviceTypes(IOLDT_C.modCommon.GetPath(ofn(i)), CatalogUIInterface.eRange.Selected, GetFile(ofn(i)))
                Select Case ErrCode
                    Case IOLDT_C.clsErr.Code.UpdateRequired
                        TCIupdateRequired = True
                End Select
            Next
            vParent.Cursor = Cursors.Default

            If TCIupdateRequired Then
                Return eImport_IOLM.TCIupdateRequired
            Else
                Return eImport_IOLM.ok
            End If
        End If

    End Function

    Public Enum eImport_IOLM
        ok
        TCIupdateRequired
    End Enum
End Class
