Imports IOLDT_C

''' <summary>
''' Fills a TreeView from a catalog by asking it for one entry after another, keeping only those
''' that pass the UI filter and hanging each under a chain of grouping nodes. Devices are grouped by
''' communication profile, vendor, family and device name, with one leaf per variant. Masters sit
''' under a Master root, grouped by fieldbus then vendor, or the reverse. Leaf keys follow the node
''' name format of ucCatalog_clsNodeKey, and AddNodeLevel reuses existing nodes so that entries with
''' the same groups share a branch.
''' </summary>
Friend Class ucCatalog_clsShowTreeView

    Private NodeKey As New ucCatalog_clsNodeKey
    ''' <summary>
    ''' reads from Ctg data base to TreeView
    ''' </summary>
    ''' <remarks></remarks>
    Friend Sub ReadDevicesToTV(ByRef Ctg_UI As CatalogUIInterface, ByVal DeviceType As ucCatalog_clsNodeKey.eDeviceType, ByRef UIInfo As ucCatalog_clsUIInfo, ByRef TV As TreeView)
        Dim DeviceName As String
        Dim nsCol As TreeNodeCollection

        Select Case DeviceType
            Case ucCatalog_clsNodeKey.eDeviceType.Device
                Dim deviceNamePrefix As String = "D_"
                DeviceName = deviceNamePrefix & "0" '  "D_0"

                Dim LastDevice As String = ""
                Dim ctgInfo As CatalogUIInterface.clsCatalogInfo
                ' The loop exits only when DeviceName is empty, and nothing in this method changes
                ' it except the catalog call, so LastDevice keeps the name that was looked up
                ' before that call and is used for the leaf keys.
                Do
                    LastDevice = DeviceName
                    ctgInfo = Ctg_UI.GetCatalogInfoDeviceType(DeviceName)
                    If Not IsNothing(ctgInfo) Then
                        ' Device entries are filtered with the IO-Link profile and no fieldbus
                        ' profile, and the last argument is fixed to True.
                        If UIInfo.FilterResult(DeviceType, ctgInfo.VendorName, ctgInfo.DeviceFamily, ctgInfo.DeviceName, ctgInfo.DeviceVariant, ctgInfo.IOLCommNetworkProfile, Nothing, True) Then
                            ' Each level's key appends the converted text of that level to the
                            ' parent's key with an underscore, so a vendor that appears under two
                            ' profiles gets two distinct nodes.
                            Dim Key As String = StrToName(ctgInfo.IOLCommNetworkProfile.Text)
                            nsCol = AddNodeLevel(TV.Nodes, Key, ctgInfo.IOLCommNetworkProfile.Text, "CATALOG", "CATALOG")
                            Key &= "_" & StrToName(ctgInfo.VendorName)
                            nsCol = AddNodeLevel(nsCol, Key, ctgInfo.VendorName, "CATALOG", "CATALOG")
                            ' An empty family or device name skips that level, so the variants
                            ' then hang directly under the last level that was added.
                            If ctgInfo.DeviceFamily <> "" Then
                                Key &= "_" & StrToName(ctgInfo.DeviceFamily)
                                nsCol = AddNodeLevel(nsCol, Key, ctgInfo.DeviceFamily, "CATALOG", "CATALOG")
                            End If
                            If ctgInfo.DeviceName <> "" Then
                                Key &= "_" & StrToName(ctgInfo.DeviceName)
                                nsCol = AddNodeLevel(nsCol, Key, ctgInfo.DeviceName, "CATALOG", "CATALOG")
                            End If

                            Dim postfix As String = "  (IOL" & ctgInfo.IOLCommNetworkProfile.IOLRevTxt & ")"
                            For iVnt As Integer = 0 To ctgInfo.DeviceVariant.Length - 1
                                ' Leaf keys are the catalog entry name plus the variant index, for
                                ' example "D_0_1" for the second variant of "D_0", which
                                ' GetCodesFromNode decodes back to device 0, variant 1.
                                AddNodeLevel(nsCol, LastDevice & "_" & iVnt.ToString, ctgInfo.DeviceVariant(iVnt).Name & postfix, ctgInfo.IOLCommNetworkProfile.ImageName, ctgInfo.IOLCommNetworkProfile.ImageName)
                            Next
                        End If
                    End If
                Loop Until DeviceName = ""
            Case ucCatalog_clsNodeKey.eDeviceType.Master
                Dim deviceNamePrefix As String = "M_"
                DeviceName = deviceNamePrefix & "0"   ' "M_0"
                Dim LastDevice As String = ""
                Dim ctgInfo As CatalogUIInterface.clsCatalogInfo
                If UIInfo.SortByFieldbus Then
                    'sort by fieldbus
                    Do
                        LastDevice = DeviceName
                        ctgInfo = Ctg_UI.GetCatalogInfoDeviceType(DeviceName)
                        If IsNothing(ctgInfo) = False Then
                            If UIInfo.FilterResult(DeviceType, ctgInfo.VendorName, ctgInfo.DeviceFamily, ctgInfo.DeviceName, ctgInfo.DeviceVariant, Nothing, ctgInfo.FBCommNetworkProfile, ctgInfo.StandAloneModeSupported) Then
                                Dim txtTCI As String = ""
                                ' Masters without stand-alone mode support are labelled as TCI
                                ' only.
                                If ctgInfo.StandAloneModeSupported = False Then txtTCI = " (TCI only)"
                                Dim key As String = "MASTER"

                                nsCol = AddNodeLevel(TV.Nodes, key, "Master", "CATALOG", "CATALOG")
                                key &= "_" & StrToName(ctgInfo.FBCommNetworkProfile.Text)
                                nsCol = AddNodeLevel(nsCol, key, ctgInfo.FBCommNetworkProfile.Text, "CATALOG", "CATALOG")
                                key &= "_" & StrToName(ctgInfo.VendorName)
                                nsCol = AddNodeLevel(nsCol, key, ctgInfo.VendorName, "CATALOG", "CATALOG")
                                ' Only variant 0 of a master is shown, keyed as the entry name
                                ' plus "_0".
                                AddNodeLevel(nsCol, LastDevice & "_0", ctgInfo.DeviceVariant(0).Name & txtTCI, ctgInfo.FBCommNetworkProfile.ImageName, ctgInfo.FBCommNetworkProfile.ImageName)
                            End If
                        End If
                    Loop Until DeviceName = ""
                Else
                    'sort by vendor
                    Do
                        LastDevice = DeviceName
                        ctgInfo = Ctg_UI.GetCatalogInfoDeviceType(DeviceName)
                        If Not IsNothing(ctgInfo) Then
                            If UIInfo.FilterResult(DeviceType, ctgInfo.VendorName, ctgInfo.DeviceFamily, ctgInfo.DeviceName, ctgInfo.DeviceVariant, Nothing, ctgInfo.FBCommNetworkProfile, ctgInfo.StandAloneModeSupported) Then
                                Dim txtTCI As String = ""
                                If ctgInfo.StandAloneModeSupported = False Then txtTCI = " (TCI only)"
                                Dim key As String = "MASTER"

                                nsCol = AddNodeLevel(TV.Nodes, key, "Master", "CATALOG", "CATALOG")
                                key &= "_" & StrToName(ctgInfo.VendorName)
                                nsCol = AddNodeLevel(nsCol, key, ctgInfo.VendorName, "CATALOG", "CATALOG")
                                key &= "_" & StrToName(ctgInfo.FBCommNetworkProfile.Text)
                                nsCol = AddNodeLevel(nsCol, key, ctgInfo.FBCommNetworkProfile.Text, "CATALOG", "CATALOG")
                                AddNodeLevel(nsCol, LastDevice & "_0", ctgInfo.DeviceVariant(0).Name & txtTCI, ctgInfo.FBCommNetworkProfile.ImageName, ctgInfo.FBCommNetworkProfile.ImageName)
                            End If
                        End If
                    Loop Until DeviceName = ""
                End If
                ' Adds the Master root even if no master passed the filter, so the root is always
                ' present; if it already exists, AddNodeLevel leaves it as it is.
                AddNodeLevel(TV.Nodes, "MASTER", "Master", "CATALOG", "CATALOG")
        End Select
    End Sub

    Private Function AddNodeLevel(ByRef nodes As TreeNodeCollection, ByVal Key As String, ByVal name As String, ByVal img As String, ByVal selimg As String) As TreeNodeCollection
        Dim bContainsKey As Boolean = False
        'TreeNode.IsValid() -> is not calles from .ContainsKey()
        For Each node As TreeNode In nodes
            ' Matching is by node Name and only among the direct children of the given collection.
            If node.Name = Key Then
                bContainsKey = True
                Exit For
            End If
        Next
        If Not bContainsKey Then
            nodes.Add(Key, name, img, selimg)
        End If
        ' Returns the children of the existing or new node so that callers can chain levels; for a
        ' duplicate key the first matching node is used.
        Return nodes(Key).Nodes
    End Function

End Class
