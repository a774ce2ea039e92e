    ''' <summary>
    ''' Holds the catalog filter settings and tree-view state for a catalog view, and applies them
    ''' to catalog entries. ReadLists rebuilds the vendor, technology and fieldbus choice lists from
    ''' the two catalogs and keeps earlier selections. CheckDefault compares every setting with its
    ''' default, and FilterResult decides for each entry whether it passes. Settings go to XML
    ''' through GetXMLFromCatalogUIInfo and come back through ReadCatalogUIInfoFromXML, which also
    ''' re-expands saved tree nodes. StoreExpantion and RestoreExpantion keep expanded and selected
    ''' nodes in memory across a tree rebuild, and every tree walk goes through GetLinearNodes.
    ''' </summary>
    Public Class ucCatalog_clsUIInfo

        ''' <summary>
        ''' Catalog read for the MasterVendor and Fieldbus lists; vDCtg below is read for
        ''' DeviceVendor and DeviceTechnology.
        ''' </summary>
        Private vMCtg As IOLDT_C.CatalogUIInterface
        Private vDCtg As IOLDT_C.CatalogUIInterface

        ''' <summary>
        ''' Result of the last CheckDefault; that method resets it to True and sets it False when
        ''' any setting differs from its default.
        ''' </summary>
        Friend IsDefault As Boolean = True
        ''' <summary>
        ''' While False, FilterResult lets every entry through. ReadCatalogUIInfoFromXML sets it to
        ''' True, and it is also copied by CopyCatalogUIInfoTo and written to XML.
        ''' </summary>
        Friend initialized As Boolean = False

        Friend SortByFieldbus As Boolean = False

        ''' <summary>
        ''' Choice lists of name and selected flag. They start empty and are filled by ReadLists or
        ''' from XML. An unselected entry hides matching catalog entries in FilterResult.
        ''' </summary>
        Friend MasterVendor(-1) As sListElement
        Friend DeviceVendor(-1) As sListElement
        Friend Fieldbus(-1) As sListElement
        Friend DeviceTechnology(-1) As sListElement

        Friend DeviceSearchText As String
        ''' <summary>
        ''' eIODDRevision.all means no revision filter; V101 and V11 keep only devices whose IO-Link
        ''' revision matches.
        ''' </summary>
        Friend IODDRevision As eIODDRevision
        ''' <summary>
        ''' When False, masters are hidden in FilterResult unless the call is for a drag-and-drop to
        ''' the topology.
        ''' </summary>
        Friend ShowAllSupportedMasters As Boolean

        ''' <summary>
        ''' Name and expanded flag of one tree node, as saved by StoreExpantion.
        ''' </summary>
        Private Class clsExpantion

            Friend name As String = ""
            Friend expanded As Boolean = False

        End Class

        ''' <summary>
        ''' Snapshot of expanded nodes from the last StoreExpantion; vSelectedNode keeps the name of
        ''' the node that was selected then.
        ''' </summary>
        Private Expantion(-1) As clsExpantion
        Private vSelectedNode As String = ""

        Friend Enum eListType
            DeviceVendor
            MasterVendor
            DeviceTechnology
            Fieldbus
        End Enum

        ''' <summary>
        ''' A value type, so assigning an element copies both its name and its flag.
        ''' </summary>
        Friend Structure sListElement
            Friend Name As String
            Friend selected As Boolean
        End Structure

        ''' <summary>
        ''' Keeps references to both catalogs only; no list is read until ReadLists or a method that
        ''' calls it runs.
        ''' </summary>
        Friend Sub New(ByRef MCtg As IOLDT_C.CatalogUIInterface, ByRef DCtg As IOLDT_C.CatalogUIInterface)
            vMCtg = MCtg
            vDCtg = DCtg
        End Sub

        ''' <summary>
        ''' Copies the filter settings into another instance. Each list gets a new array that is
        ''' filled element by element, so a later ReDim on either side does not affect the other.
        ''' IsDefault, the expansion snapshot and the catalog references are not copied.
        ''' </summary>
        Friend Sub CopyCatalogUIInfoTo(ByRef CatalogUIInfo As ucCatalog_clsUIInfo)

            With CatalogUIInfo

                .initialized = Me.initialized
                .IODDRevision = Me.IODDRevision
                .SortByFieldbus = Me.SortByFieldbus

                .DeviceSearchText = Me.DeviceSearchText

                .ShowAllSupportedMasters = Me.ShowAllSupportedMasters

                ' With an empty source list, Length - 1 is -1, so the target becomes an empty
                ' array.
                ReDim .MasterVendor(Me.MasterVendor.Length - 1)
                For i = 0 To Me.MasterVendor.Length - 1
                    .MasterVendor(i) = Me.MasterVendor(i)
                Next

                ReDim .DeviceVendor(Me.DeviceVendor.Length - 1)
                For i = 0 To Me.DeviceVendor.Length - 1
                    .DeviceVendor(i) = Me.DeviceVendor(i)
                Next

                ReDim .Fieldbus(Me.Fieldbus.Length - 1)
                For i = 0 To Me.Fieldbus.Length - 1
                    .Fieldbus(i) = Me.Fieldbus(i)
                Next

                ReDim .DeviceTechnology(Me.DeviceTechnology.Length - 1)
                For i = 0 To Me.DeviceTechnology.Length - 1
                    .DeviceTechnology(i) = Me.DeviceTechnology(i)
                Next

            End With

        End Sub

        ''' <summary>
        ''' Clears the search text, sets the revision to all, selects every entry of all four lists,
        ''' turns SortByFieldbus off and ShowAllSupportedMasters on, then recomputes IsDefault.
        ''' CheckDefault rereads the lists, and any entry new to the catalog arrives selected.
        ''' </summary>
        Friend Sub SetToDefault()

            Dim i As Integer

            DeviceSearchText = ""

            IODDRevision = eIODDRevision.all

            For i = 0 To DeviceVendor.Length - 1
                DeviceVendor(i).selected = True
            Next

            For i = 0 To DeviceTechnology.Length - 1
                DeviceTechnology(i).selected = True
            Next
            'Default-Value is "not selected".
            SortByFieldbus = False

            ShowAllSupportedMasters = True

            For i = 0 To MasterVendor.Length - 1
                MasterVendor(i).selected = True
            Next

            For i = 0 To Fieldbus.Length - 1
                Fieldbus(i).selected = True
            Next

            Call Me.CheckDefault()

        End Sub

        ''' <summary>
        ''' Sets IsDefault to False when any setting differs from its default: non-empty search
        ''' text, a revision other than all, any unselected list entry, SortByFieldbus on, or
        ''' ShowAllSupportedMasters off. Example: a single unselected fieldbus among otherwise fully
        ''' selected lists gives False.
        ''' </summary>
        Friend Function CheckDefault() As Boolean

            ' Rereads the lists first so that entries added to the catalog since the last read are
            ' counted. They arrive selected and so do not break the default state.
            Call ReadLists()

            IsDefault = True

            If DeviceSearchText <> "" Then
                IsDefault = False
            End If

            If IODDRevision <> eIODDRevision.all Then
                IsDefault = False
            End If

            For Each D As sListElement In DeviceVendor
                If Not D.selected Then
                    IsDefault = False
                End If
            Next

            For Each D As sListElement In DeviceTechnology
                If Not D.selected Then
                    IsDefault = False
                End If
            Next
            'Default-Value is "not selected".
            If SortByFieldbus Then
                IsDefault = False
            End If

            If Not ShowAllSupportedMasters Then
                IsDefault = False
            End If

            For Each D As sListElement In MasterVendor
                If Not D.selected Then
                    IsDefault = False
                End If
            Next

            For Each D As sListElement In Fieldbus
                If Not D.selected Then
                    IsDefault = False
                End If
            Next

            Return IsDefault

        End Function

        ''' <summary>
        ''' Device lists come from the device catalog and master lists from the master catalog. Each
        ''' call merges the new entries with the current selections in place.
        ''' </summary>
        Friend Sub ReadLists()
            Call ReadList(eListType.DeviceVendor, vDCtg, DeviceVendor)
            Call ReadList(eListType.MasterVendor, vMCtg, MasterVendor)
            Call ReadList(eListType.DeviceTechnology, vDCtg, DeviceTechnology)
            Call ReadList(eListType.Fieldbus, vMCtg, Fieldbus)
        End Sub

        ''' <summary>
        ''' Rebuilds one choice list from a catalog and merges in the earlier selections.
        ''' ListElement is replaced by a new array.
        ''' </summary>
        Private Sub ReadList(ByVal ListType As eListType, ByRef Ctg As IOLDT_C.CatalogUIInterface, ByRef ListElement As sListElement())

            Dim NewList(-1) As sListElement
            Dim CatalogElementPrefix As String
            ' The prefix picks the starting key: D_0 for device lists and M_0 for master lists.
            Select Case ListType
                Case eListType.DeviceVendor, eListType.DeviceTechnology
                    CatalogElementPrefix = "D_"
                Case eListType.MasterVendor, eListType.Fieldbus
                    CatalogElementPrefix = "M_"
                Case Else
                    CatalogElementPrefix = ""
            End Select

            Dim LastName$
            Dim currentName$ = CatalogElementPrefix + "0"
            LastName$ = ""
            Dim Entry As IOLDT_C.CatalogUIInterface.clsCatalogInfo
            Dim Exists As Boolean
            Dim Name$

            ' currentName is passed to GetCatalogInfoDeviceType on each pass. The loop ends when
            ' that call returns Nothing or when currentName is empty afterwards.
            Do
                LastName$ = currentName
                Entry = Ctg.GetCatalogInfoDeviceType(currentName$)

                If IsNothing(Entry) Then
                    Exit Do
                End If

                Exists = False
                Name$ = ""

                ' Names are compared case-insensitively, so "ABC" and "abc" give one entry under
                ' the spelling seen first.
                Select Case ListType
                    Case eListType.DeviceVendor, eListType.MasterVendor

                        Name = Entry.VendorName
                        For i = 0 To NewList.Length - 1
                            If LCase(NewList(i).Name) = LCase(Name) Then
                                Exists = True
                                Exit For
                            End If
                        Next

                    Case eListType.DeviceTechnology

                        Name = Entry.IOLCommNetworkProfile.Text
                        For i = 0 To NewList.Length - 1
                            If LCase(NewList(i).Name) = LCase(Name) Then
                                Exists = True
                                Exit For
                            End If
                        Next

                    Case eListType.Fieldbus

                        Name = Entry.FBCommNetworkProfile.Text
                        For i = 0 To NewList.Length - 1

                            If LCase(NewList(i).Name) = LCase(Name) Then
                                Exists = True
                                Exit For
                            End If

                        Next
                End Select

                ' New names are appended selected, so an entry unknown to the earlier list starts
                ' visible.
                If Not Exists Then
                    ReDim Preserve NewList(NewList.Length)
                    NewList(NewList.Length - 1).Name = Name
                    NewList(NewList.Length - 1).selected = True
                End If

            Loop While currentName <> ""

            ' Carries selections over by exact, case-sensitive name. Example: the old list has A
            ' unselected and B selected, and the catalog now yields A and C. The result is A
            ' unselected and C selected, and B is dropped.
            For i = 0 To ListElement.Length - 1
                For j = 0 To NewList.Length - 1
                    If ListElement(i).Name = NewList(j).Name Then
                        NewList(j).selected = ListElement(i).selected
                    End If
                Next
            Next

            ' ReDim on the ByRef parameter gives the caller a fresh array. With no catalog entries
            ' the list ends up empty.
            ReDim ListElement(NewList.Length - 1)
            For i = 0 To NewList.Length - 1
                ListElement(i).Name = NewList(i).Name
                ListElement(i).selected = NewList(i).selected
            Next

        End Sub


        ''' <summary>
        ''' Returns True when a catalog entry passes the current filters. Before initialization
        ''' every entry passes. Device types other than Device and Master fall through and return
        ''' False.
        ''' </summary>
        Friend Function FilterResult(ByVal DeviceType As ucCatalog_clsNodeKey.eDeviceType, ByVal VendorName As String, ByVal DeviceFamily As String, ByVal DeviceName As String, ByRef DeviceVariants() As IOLDT_C.CatalogUIInterface.clsVariant, ByVal IOLCommNetworkProfile As IOLDT_C.modCommNetProfile.clsIOLCommNetProfile, ByVal FBCommNetworkProfile As IOLDT_C.modCommNetProfile.clsFBCommNetProfile, ByVal DragDropToTopo As Boolean) As Boolean

            Dim Result As Boolean = False

            If Not initialized Then
                Return True
            End If

            Select Case DeviceType

                Case ucCatalog_clsNodeKey.eDeviceType.Device

                    Dim tmp As Boolean

                    ' The vendor must match case-insensitively and be selected; any such match
                    ' sets Result.
                    For j = 0 To DeviceVendor.Length - 1
                        If LCase(DeviceVendor(j).Name) = LCase(VendorName) And DeviceVendor(j).selected Then
                            Result = True
                        End If
                    Next

                    tmp = False
                    For j = 0 To DeviceTechnology.Length - 1
                        ' The technology name must match exactly, including case, and be selected.
                        If DeviceTechnology(j).Name = IOLCommNetworkProfile.Text And DeviceTechnology(j).selected Then
                            tmp = True
                        End If
                    Next

                    Result = Result And tmp

                    ' With all, no revision check is applied.
                    Select Case IODDRevision
                        Case eIODDRevision.V101
                            Result = Result And IOLCommNetworkProfile.IOLRevision = IOLDT_IODI.iIODI.eIOLRevision.v101
                        Case eIODDRevision.V11
                            Result = Result And IOLCommNetworkProfile.IOLRevision = IOLDT_IODI.iIODI.eIOLRevision.v11
                        Case Else
                    End Select

                    ' The search text must occur, ignoring case, in the family, the device name or
                    ' any variant name. An empty search text matches any non-empty text.
                    tmp = False
                    If InStr(LCase(DeviceFamily), LCase(DeviceSearchText)) > 0 Then
                        tmp = True
                    End If
                    If InStr(LCase(DeviceName), LCase(DeviceSearchText)) > 0 Then
                        tmp = True
                    End If
                    For i = 0 To DeviceVariants.Length - 1
                        If InStr(LCase(DeviceVariants(i).Name), LCase(DeviceSearchText)) > 0 Then
                            tmp = True
                        End If
                    Next

                    Result = Result And tmp

                ' With ShowAllSupportedMasters False, masters pass only when DragDropToTopo is
                ' True. Otherwise Result stays False, whatever the vendor and fieldbus selections
                ' are.
                Case ucCatalog_clsNodeKey.eDeviceType.Master

                    For j = 0 To MasterVendor.Length - 1
                        If LCase(MasterVendor(j).Name) = LCase(VendorName) And MasterVendor(j).selected And (DragDropToTopo Or ShowAllSupportedMasters) Then
                            Result = True
                        End If
                    Next

                    Dim tmp As Boolean = False
                    For j = 0 To Fieldbus.Length - 1
                        ' The fieldbus name must match exactly, including case, and be selected.
                        If Fieldbus(j).Name = FBCommNetworkProfile.Text And Fieldbus(j).selected Then
                            tmp = True
                        End If
                    Next

                    Result = Result And tmp
                    Result = Result And (DragDropToTopo Or ShowAllSupportedMasters)

            End Select

            Return Result

        End Function

        ''' <summary>
        ''' Loads settings, tree expansion and choice lists from a saved XML string. Empty XML, or
        ''' an initialized attribute other than True, falls back to freshly read lists with default
        ''' settings. Otherwise the lists are taken from the XML as saved, without rereading the
        ''' catalog.
        ''' </summary>
        Friend Sub ReadCatalogUIInfoFromXML(ByRef TV As TreeView, ByRef sXML As String)

            If sXML = "" Then
                Call ReadLists()
                Call SetToDefault()
                initialized = True
                Exit Sub
            End If

            Dim TN(-1) As TreeNode
            ' Flattens the tree once so that each saved node name can be found at any depth.
            Call Me.GetLinearNodes(TV.Nodes, TN)

            Dim element_count As Integer
            Dim Path As String
            Dim tmp As Boolean
            Dim Name As String
            Dim Node As TreeNode

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo"

            initialized = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "initialized") = "True"

            If Not initialized Then
                Call ReadLists()
                Call SetToDefault()
                initialized = True
                Exit Sub
            End If

            ' The revision is stored as the enum name written by GetXMLFromCatalogUIInfo and is
            ' parsed back here; a missing attribute means all.
            If IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "iODDRevision") <> "" Then
                Me.IODDRevision = [Enum].Parse(GetType(eIODDRevision), IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "iODDRevision"))
            Else
                Me.IODDRevision = eIODDRevision.all
            End If

            ' Flags are stored through Boolean.ToString, so only the exact text True turns them
            ' on.
            Me.SortByFieldbus = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "sortByFieldbus") = "True"
            Me.DeviceSearchText = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "deviceSearchText")
            Me.ShowAllSupportedMasters = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path, "showAllSupportedMasters") = "True"

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo\Node"
            element_count = IOLDT_C.modCommon.xLib.XmlGetNumberOfElements(sXML, Path)

            For i = 0 To element_count - 1

                Name = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "name")
                ' The attribute text is converted to Boolean by Visual Basic's implicit
                ' conversion.
                tmp = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "expanded")

                ' Expands the first node with the saved name. Nodes are matched by Name, not by
                ' their displayed text.
                For Each Node In TN
                    If Node.Name = Name Then
                        If tmp Then
                            Node.Expand()
                            Exit For
                        End If
                    End If
                Next

            Next

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo\DeviceVendor"
            element_count = IOLDT_C.modCommon.xLib.XmlGetNumberOfElements(sXML, Path)
            ' ReDim with element_count - 1 replaces the list; a count of zero leaves it empty.
            ReDim DeviceVendor(element_count - 1)

            For i = 0 To element_count - 1
                DeviceVendor(i).Name = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "name")
                DeviceVendor(i).selected = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "selected")
            Next

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo\MasterVendor"
            element_count = IOLDT_C.modCommon.xLib.XmlGetNumberOfElements(sXML, Path)
            ReDim MasterVendor(element_count - 1)

            For i = 0 To element_count - 1
                MasterVendor(i).Name = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "name")
                MasterVendor(i).selected = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "selected")
            Next

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo\Fieldbus"
            element_count = IOLDT_C.modCommon.xLib.XmlGetNumberOfElements(sXML, Path)
            ReDim Fieldbus(element_count - 1)

            For i = 0 To element_count - 1
                Fieldbus(i).Name = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "name")
                Fieldbus(i).selected = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "selected")
            Next

            Path = "IOLINK_Device_Tool_Ini\CatalogUIInfo\DeviceTechnology"
            element_count = IOLDT_C.modCommon.xLib.XmlGetNumberOfElements(sXML, Path)
            ReDim DeviceTechnology(element_count - 1)

            For i = 0 To element_count - 1
                DeviceTechnology(i).Name = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "name")
                DeviceTechnology(i).selected = IOLDT_C.modCommon.xLib.XmlGetValue(sXML, Path & "(" & i & ")", "selected")
            Next

        End Sub

        ''' <summary>
        ''' Writes a CatalogUIInfo element with the settings as attributes, then one Node child per
        ''' expanded tree node, then one child per list entry. Booleans use ToString and the enum
        ''' uses its name, which are the forms ReadCatalogUIInfoFromXML reads back. The caller owns
        ''' the writer and any enclosing elements.
        ''' </summary>
        Friend Sub GetXMLFromCatalogUIInfo(ByRef XMLobj As Xml.XmlTextWriter, ByRef TV As TreeView)

            With XMLobj

                .WriteStartElement("CatalogUIInfo")
                .WriteAttributeString("initialized", Me.initialized.ToString)
                .WriteAttributeString("iODDRevision", Me.IODDRevision.ToString)
                .WriteAttributeString("sortByFieldbus", Me.SortByFieldbus.ToString)
                .WriteAttributeString("deviceSearchText", Me.DeviceSearchText)
                .WriteAttributeString("showAllSupportedMasters", Me.ShowAllSupportedMasters.ToString)

                Dim TN(-1) As TreeNode
                Call Me.GetLinearNodes(TV.Nodes, TN)

                For Each Node As TreeNode In TN
                    ' Collapsed nodes are not written, so every node read back from the XML is
                    ' expanded.
                    If Node.IsExpanded Then
                        .WriteStartElement("Node")
                        .WriteAttributeString("name", Node.Name)
                        .WriteAttributeString("expanded", Node.IsExpanded.ToString)
                        .WriteEndElement()
                    End If
                Next

                For i = 0 To DeviceVendor.Length - 1
                    .WriteStartElement("DeviceVendor")
                    .WriteAttributeString("name", Me.DeviceVendor(i).Name)
                    .WriteAttributeString("selected", Me.DeviceVendor(i).selected.ToString)
                    .WriteEndElement()
                Next

                For i = 0 To MasterVendor.Length - 1
                    .WriteStartElement("MasterVendor")
                    .WriteAttributeString("name", Me.MasterVendor(i).Name)
                    .WriteAttributeString("selected", Me.MasterVendor(i).selected.ToString)
                    .WriteEndElement()
                Next

                For i = 0 To Fieldbus.Length - 1
                    .WriteStartElement("Fieldbus")
                    .WriteAttributeString("name", Me.Fieldbus(i).Name)
                    .WriteAttributeString("selected", Me.Fieldbus(i).selected.ToString)
                    .WriteEndElement()
                Next

                For i = 0 To DeviceTechnology.Length - 1
                    .WriteStartElement("DeviceTechnology")
                    .WriteAttributeString("name", Me.DeviceTechnology(i).Name)
                    .WriteAttributeString("selected", Me.DeviceTechnology(i).selected.ToString)
                    .WriteEndElement()
                Next

                .WriteEndElement()
            End With

        End Sub

        Friend Enum eIODDRevision
            all
            V101
            V11
        End Enum

        ''' <summary>
        ''' Expands the nodes saved by the last StoreExpantion and reselects the saved node.
        ''' Matching is by node Name, so it works on a rebuilt tree; names that are not found are
        ''' skipped.
        ''' </summary>
        Friend Sub RestoreExpantion(ByRef TV As TreeView)

            Dim TN(-1) As TreeNode
            Call Me.GetLinearNodes(TV.Nodes, TN)

            For i = 0 To Expantion.Length - 1
                For Each Node As TreeNode In TN
                    If Node.Name = Expantion(i).name Then
                        If Expantion(i).expanded Then
                            Node.Expand()
                            Exit For
                        End If
                    End If
                Next
            Next

            If vSelectedNode <> "" Then
                For Each Node As TreeNode In TN
                    If Node.Name = vSelectedNode Then
                        ' If several nodes share the name, the last one in depth-first order stays
                        ' selected.
                        TV.SelectedNode = Node
                    End If
                Next
            End If

        End Sub

        ''' <summary>
        ''' Takes a fresh snapshot of the expanded node names and the selected node name.
        ''' RestoreExpantion reads this snapshot back by node name.
        ''' </summary>
        Friend Sub StoreExpantion(ByRef TV As TreeView)

            ReDim Expantion(-1)

            ' With no selection, the earlier name is kept rather than cleared.
            If Not IsNothing(TV.SelectedNode) Then
                vSelectedNode = TV.SelectedNode.Name
            End If

            Dim TN(-1) As TreeNode
            Call Me.GetLinearNodes(TV.Nodes, TN)
            For Each Node As TreeNode In TN
                If Node.IsExpanded Then
                    ReDim Preserve Expantion(Expantion.Length)
                    Expantion(Expantion.Length - 1) = New clsExpantion
                    Expantion(Expantion.Length - 1).name = Node.Name
                    Expantion(Expantion.Length - 1).expanded = Node.IsExpanded
                End If
            Next

        End Sub

        ''' <summary>
        ''' Appends every node of the collection and its descendants to LN in depth-first pre-order,
        ''' parent before children. LN is extended, not cleared, so callers pass an empty array.
        ''' </summary>
        Private Sub GetLinearNodes(ByRef nodes As TreeNodeCollection, ByRef LN() As TreeNode)

            For Each n As TreeNode In nodes
                ' Each ReDim Preserve copies the array into a new array one element longer.
                ReDim Preserve LN(LN.Length)
                LN(LN.Length - 1) = n
                Call Me.GetLinearNodes(n.Nodes, LN)
            Next

        End Sub

    End Class
