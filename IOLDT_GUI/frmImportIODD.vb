' Lets the user choose a folder, lists the IODD XML files found there in the grid DGV, and hands
' the checked ones to the catalog interface for import. The public open method must run before the
' form is shown: it stores the catalog interface and the parent control whose vIni holds the
' recent-path list, then reads the V5 flag that switches on vendor, device and revision filtering
' and the web download button. Each input control (path box, folder dialog, ID boxes, revision
' box, subfolder check, context menus) writes into the Filter_* fields and then calls ApplyFilter,
' which rebuilds the grid from scratch. Paths pass through SetNewPath and SetLastPath into a
' history of at most ten entries in vParent.vIni, which InitCbPath prunes and loads back into
' cbPath.
Imports Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO

Imports System.Collections.ObjectModel
Imports IOLDT_C
Imports IOLDT_IODI.iIODI
Imports IOLDT_P
Imports IOLDT_DC

Public Class frmImportIODD

    ''' <summary>
    ''' Receives the ImportDeviceTypes calls in cmdImport_Click; only open assigns it.
    ''' </summary>
    Dim vDCtg_UI As CatalogUIInterface
    ''' <summary>
    ''' Owner of vIni, which holds the recent-path history; InitCbPath and SetLastPath dereference
    ''' it, so open must assign it before they run.
    ''' </summary>
    Dim vParent As ucCatalog
    ''' <summary>
    ''' True when Custom.AddIn.C8() shares a bit with CustomV5; decides whether IODD files are
    ''' parsed for their IDs and whether the ID filters, the revision box and the database button
    ''' are shown.
    ''' </summary>
    Dim V5 As Boolean = False
    ''' <summary>
    ''' Source of the vendor entries in the CMS_VID menu and of the tooltip lookup in CheckVID.
    ''' </summary>
    Dim VendorIdTable As New clsVendorIdTable


    ''' <summary>
    ''' ID filters read by ApplyFilter; a value of 0 means that ID is not filtered.
    ''' </summary>
    Dim Filter_DID As Integer = 0
    Dim Filter_VID As Integer = 0
    ''' <summary>
    ''' These two flags choose the file name patterns in ApplyFilter; with both True, IODD 1.0.1 and
    ''' 1.1 files are listed.
    ''' </summary>
    Dim Filter_RID10 As Boolean = True
    Dim Filter_RID11 As Boolean = True
    ''' <summary>
    ''' Base folder of the search. Grid rows keep only the part of the path below it, so
    ''' cmdImport_Click needs the same value that was used when the grid was filled.
    ''' </summary>
    Dim Filter_Path As String = ""
    ''' <summary>
    ''' Toggle state for cmdSelectAll_Click; each click recomputes it from the grid.
    ''' </summary>
    Dim SelectAll As Boolean = False

    ''' <summary>
    ''' True while InitCbPath selects an entry in code, so that cbPath_SelectedIndexChanged does not
    ''' call SetNewPath again.
    ''' </summary>
    Dim DoNothing As Boolean = False

    Private Sub frmImportIODD_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Load only sets the texts for the current language; all data setup happens in open.
        Texts.SetLanguage(Me)

    End Sub


    ''' <summary>
    ''' Prepares the form each time before it is shown. Cancel and import only hide the form, so the
    ''' same instance is reused and these steps reset it. VID, DID and RID preset the filters; with
    ''' VID 0 the defaults stay (both revisions, no ID filter).
    ''' </summary>
    Sub open(ByRef DCtg_UI As CatalogUIInterface, _
             ByRef Parent As ucCatalog, _
             Optional ByVal VID As Integer = 0, _
             Optional ByVal DID As Integer = 0, _
             Optional ByVal RID As eIOLRevision = eIOLRevision.V11)

        ' Assigned before InitCbPath, which reads vParent.vIni, and before cbRev changes, because
        ' cbRev_SelectedIndexChanged ignores changes while vParent is Nothing.
        vDCtg_UI = DCtg_UI
        vParent = Parent

        'Init path cbx in form
        InitCbPath()

        V5 = (Custom.AddIn.C8() And Custom.AddIn.CustomV5) > 0

        lblFilter.Visible = V5
        lblVendorID.Visible = V5
        tbVendorId.Visible = V5
        lblDeviceId.Visible = V5
        tbDeviceId.Visible = V5
        lblRev.Visible = V5
        cbRev.Visible = V5
        ' The free-text search box is hidden in both modes; its handlers only run ApplyFilter
        ' again.
        lblSearchText.Visible = False
        tbSearchText.Visible = False

        DGV_DID.Visible = V5
        DGV_VID.Visible = V5

        If V5 Then

            ' The first entry is the hex/dec switch. Each vendor entry ends in "(0x....)", which
            ' CMS_VID_ItemClicked cuts out again to fill the vendor box.
            CMS_VID.Items.Clear()
            CMS_VID.Items.Add(msg("SwitchValueHexDec", "Switch value hex/dec"))
            CMS_VID.Items.Add("-")

            For Each v As clsVendorIdTable.clsVendor In VendorIdTable.VendorIdTable

                CMS_VID.Items.Add(v.VendorName & " (0x" & HEX4(v.VendorId) & ")")

            Next

            CMS_DID.Items.Clear()
            CMS_DID.Items.Add(msg("SwitchValueHexDec", "Switch value hex/dec"))

        End If

        If V5 And (VID > 0) Then

            tbVendorId.Text = "0x" & HEX4(VID)
            tbDeviceId.Text = "0x" & HEX6(DID)

            ' Setting SelectedIndex raises cbRev_SelectedIndexChanged, which sets the revision
            ' flags and already runs ApplyFilter. Index 1 means 1.1 only and index 2 means 1.0
            ' only.
            If RID = eIOLRevision.V11 Then
                cbRev.SelectedIndex = 1
            Else
                cbRev.SelectedIndex = 2
            End If

            ' The ID filters are set after cbRev, so the ApplyFilter run started by cbRev still
            ' uses the old IDs; the ApplyFilter call at the end of open uses the new ones.
            Filter_DID = DID
            Filter_VID = VID
            Filter_RID10 = (RID = eIOLRevision.V10)
            Filter_RID11 = (RID = eIOLRevision.V11)


        End If

        cmdIOLDatabase.Visible = V5
        ' The web database search needs both IDs; ApplyFilter evaluates this again from the filter
        ' fields.
        cmdIOLDatabase.Enabled = (VID > 0) And (DID > 0)


        If Not V5 Then

            ' Without V5 the database button is hidden, so its width plus its gap to the folder
            ' button goes to the path box. Example: folder button Left 240 and Width 40, database
            ' button Left 300 and Width 30, give a gap of 20 and dY 50. The folder button moves
            ' right by 50 and cbPath grows by 50.
            Dim dY As Integer = cmdIOLDatabase.Width + (cmdIOLDatabase.Left - (cmdSearchFolder.Left + cmdSearchFolder.Width))

            cmdSearchFolder.Left += dY
            cbPath.Width += dY

        End If


        DGV.Rows.Clear()
        ' Fills the grid from the Filter_Path that InitCbPath set; focus goes to Import so that
        ' Enter confirms.
        ApplyFilter()
        cmdImport.Select()

    End Sub

    Private Sub cmdSearchFolder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSearchFolder.Click

        '########################################################################################################
        'Get directory for search
        '########################################################################################################

        FolderBrowserDialog1.Description = "Search path for IODD import"
        FolderBrowserDialog1.RootFolder = Environment.SpecialFolder.MyComputer
        ' The dialog opens at whatever the path box currently shows.
        FolderBrowserDialog1.SelectedPath = cbPath.Text
        FolderBrowserDialog1.ShowNewFolderButton = False
        ' Any result other than OK leaves the path and the grid unchanged.
        If FolderBrowserDialog1.ShowDialog() <> DialogResult.OK Then Exit Sub

        'End if dialog canceled 
        If FolderBrowserDialog1.SelectedPath = "" Then Exit Sub

        ' SetLastPath puts the folder at the top of the history, rebuilds cbPath and sets
        ' Filter_Path before the grid is refilled.
        SetLastPath(FolderBrowserDialog1.SelectedPath)

        ApplyFilter()

    End Sub

    ''' <summary>
    ''' Rows are cleared first, so each call shows only the current result. If Filter_Path is not an
    ''' existing folder, the grid stays empty.
    ''' </summary>
    Private Sub ApplyFilter()
        '############################################################################################################
        'Modul: Apply filter
        'Date: 04.03.08
        '----------------------------------------------------------------------------------------------------------
        'Descritpion: filter IODD list in DGV
        '############################################################################################################

        Dim Files As ReadOnlyCollection(Of String)
        Dim FiltExt() As String
        Dim exErr1 As Exception
        Dim exErr2 As Exception

        '########################################################################################################
        'Define filter
        '########################################################################################################

        Cursor.Current = Cursors.WaitCursor

        ' With both flags False the last branch is taken, so 1.1 files are still listed.
        If Filter_RID10 And Filter_RID11 Then
            FiltExt = {"*IODD1.0.1.xml", "*IODD1.1.xml"}
        ElseIf Filter_RID10 Then
            FiltExt = {"*IODD1.0.1.xml"}
        Else
            FiltExt = {"*IODD1.1.xml"}
        End If


        Files = Nothing

        'Search only if search filter available

        cmdIOLDatabase.Enabled = (Filter_DID > 0) And (Filter_VID > 0)

        DGV.Rows.Clear()

        If My.Computer.FileSystem.DirectoryExists(Filter_Path) Then

            '########################################################################################################
            'Sub directories - if option is choosen
            '########################################################################################################

            If ChkSubdir.Checked Then

                ' A deep search can throw, for example on a folder that cannot be read. It is
                ' tried once more after the UI has processed pending messages and one second has
                ' passed.
                Try
                    Files = My.Computer.FileSystem.GetFiles(Filter_Path, _
                                                            FileIO.SearchOption.SearchAllSubDirectories, _
                                                            FiltExt)

                Catch exErr1

                    Application.DoEvents()
                    System.Threading.Thread.Sleep(1000)

                    Try
                        Files = My.Computer.FileSystem.GetFiles(Filter_Path, _
                                                                FileIO.SearchOption.SearchAllSubDirectories, _
                                                                FiltExt)
                    Catch exErr2
                        ' Both attempts failed: the error is shown and no file is listed.
                        MsgBox(msg("DirectoryNotAccessible", "Access to this path is denied"), MsgBoxStyle.Exclamation, cTitel)
                        Files = New ReadOnlyCollection(Of String)(New String() {})
                    End Try

                End Try

                '########################################################################################################
                'current directory
                '########################################################################################################
            Else

                ' The top-level search has no retry, and this method does not catch an exception
                ' from it.
                Files = My.Computer.FileSystem.GetFiles(Filter_Path, _
                                                        FileIO.SearchOption.SearchTopLevelOnly, _
                                                         FiltExt)

            End If

            '########################################################################################################
            'Fill table
            '########################################################################################################

            For Each File As String In Files

                ' Without V5, every file matching a pattern is listed unread. With V5, a file is
                ' kept only if ReadIODD returns 0 and its IDs equal each ID filter that is not 0.
                Dim PermitL As Boolean = True

                ' Stays Nothing without V5 and is read only inside V5 branches.
                Dim DevCatTemp As clsDeviceCatalog.clsDeviceT = Nothing

                If V5 Then

                    '########################################################################################################
                    'Create instance of temp device catalog
                    '########################################################################################################
                    DevCatTemp = New clsDeviceCatalog.clsDeviceT

                    '########################################################################################################
                    'Read IODD file
                    '########################################################################################################

                    If DevCatTemp.IODD.ReadIODD(File, False) = 0 Then

                        If Filter_VID > 0 Then
                            If DevCatTemp.IODD.ProfileBody.DeviceIdentity.vendorId <> Filter_VID Then _
                                PermitL = False
                        End If

                        If Filter_DID > 0 Then
                            If DevCatTemp.IODD.ProfileBody.DeviceIdentity.deviceId <> Filter_DID Then _
                                PermitL = False
                        End If

                    Else

                        PermitL = False

                    End If

                End If

                '########################################################################################################
                'Add data to DGV if identical
                '########################################################################################################

                If PermitL Then
                    With DGV
                        .Rows.Add()
                        .Rows(.Rows.Count - 1).Cells("DGV_IODD").Value = GetFile(File)
                        ' The grid keeps only the folder part that follows Filter_Path, and
                        ' cmdImport_Click puts Filter_Path in front again. Example: for
                        ' Filter_Path "C:\IODD" and the folder "C:\IODD\Sub" from GetPath, Mid
                        ' starts at character 8 and yields "\Sub".
                        Dim SubPath As String = Mid(GetPath(File), Filter_Path.Length + 1)
                        .Rows(.Rows.Count - 1).Cells("DGV_Path").Value = SubPath

                        If V5 Then
                            ' These values come from the parsed IODD and are shown in hex.
                            .Rows(.Rows.Count - 1).Cells("DGV_VID").Value = "0x" & HEX4(DevCatTemp.IODD.ProfileBody.DeviceIdentity.vendorId)
                            .Rows(.Rows.Count - 1).Cells("DGV_DID").Value = "0x" & HEX6(DevCatTemp.IODD.ProfileBody.DeviceIdentity.deviceId)

                        End If

                    End With

                End If

            Next

            '########################################################################################################
            'Select the entire field if there is only one item in the DGV
            '########################################################################################################
            If DGV.Rows.Count = 1 Then
                ' A single hit is checked in advance so that Import can be pressed at once.
                DGV.Rows(0).Cells("DGV_Chk").Value = True


            End If

        End If

        Cursor.Current = Cursors.Default

    End Sub


    ''' <summary>
    ''' Enter applies the vendor filter at once. Leaving the box applies it again, so both events
    ''' can run ApplyFilter one after the other.
    ''' </summary>
    Private Sub tbVendorId_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbVendorId.KeyPress
        If e.KeyChar = Chr(13) Then
            Filter_VID = CheckVID()
            ApplyFilter()
        End If
    End Sub


    Private Sub tbVendorId_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbVendorId.Leave
        Filter_VID = CheckVID()
        ApplyFilter()
    End Sub


    ''' <summary>
    ''' A "0x" prefix in either case means hex, otherwise decimal; Val reads up to the first
    ''' character it cannot use. The box is rewritten in that form. Example: "0X1a" gives 26 and is
    ''' shown as "0x" &amp; HEX4(26); "12abc" gives 12 and is shown as "12".
    ''' </summary>
    Private Function CheckVID() As Integer

        Dim Value As Integer
        Dim Input As String = tbVendorId.Text

        If LCase(Mid(Input, 1, 2)) = "0x" Then
            Value = CInt(Val("&H" & Mid(Input, 3)))
            tbVendorId.Text = "0x" & HEX4(Value)
        Else
            Value = CInt(Val(Input))
            tbVendorId.Text = Value.ToString
        End If

        ' 0 stands for no filter, so the box is emptied. A negative value keeps its text, and
        ' ApplyFilter ignores it because it filters only on values above 0.
        If Value = 0 Then tbVendorId.Text = ""

        ' Vendor IDs are 16 bit. Anything above 65535 clears the box and removes the filter.
        If Value > 65535 Then
            tbVendorId.Text = ""
            Value = 0
        End If


        ' The tooltip shows the vendor name from the table, or "unknown". If the table holds an ID
        ' twice, the last match wins.
        Dim ToolTip As String = "unknown"

        For Each v As clsVendorIdTable.clsVendor In VendorIdTable.VendorIdTable
            If Value = v.VendorId Then
                ToolTip = v.VendorName
            End If
        Next

        Me.ToolTip1.SetToolTip(Me.tbVendorId, ToolTip)

        Return Value

    End Function

    ''' <summary>
    ''' Same Enter and Leave handling as the vendor box; each event stores the parsed value and
    ''' refreshes the grid.
    ''' </summary>
    Private Sub tbDeviceId_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbDeviceId.KeyPress

        If e.KeyChar = Chr(13) Then
            Filter_DID = CheckDID()
            ApplyFilter()
        End If

    End Sub

    Private Sub tbDeviceId_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbDeviceId.Leave
        Filter_DID = CheckDID()
        ApplyFilter()

    End Sub


    ''' <summary>
    ''' Parses the device box like CheckVID: hex with a "0x" prefix, decimal otherwise. It formats
    ''' with HEX6 and sets no tooltip.
    ''' </summary>
    Private Function CheckDID() As Integer

        Dim Value As Integer
        Dim Input As String = tbDeviceId.Text

        If LCase(Mid(Input, 1, 2)) = "0x" Then
            Value = CInt(Val("&H" & Mid(Input, 3)))
            tbDeviceId.Text = "0x" & HEX6(Value)
        Else
            Value = CInt(Val(Input))
            tbDeviceId.Text = Value.ToString
        End If


        If Value = 0 Then tbDeviceId.Text = ""

        ' Device IDs are 24 bit, so 16777215 is the largest value that is kept; a larger one
        ' removes the filter.
        If Value > 16777215 Then
            tbDeviceId.Text = ""
            Value = 0

        End If


        Return Value


    End Function

    ''' <summary>
    ''' tbSearchText is hidden by open, so these handlers only refresh the grid.
    ''' </summary>
    Private Sub tbSearchText_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbSearchText.KeyPress
        If e.KeyChar = Chr(13) Then ApplyFilter()
    End Sub

    Private Sub tbSearchText_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbSearchText.Leave
        ApplyFilter()
    End Sub

    ''' <summary>
    ''' Enable search in sub directories if checkmark is changed
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub ChkSubdir_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ChkSubdir.CheckedChanged

        ' Before a deep search is allowed, all subfolders below Filter_Path are counted.
        If ChkSubdir.Checked Then

            Try
                Dim dirs As ReadOnlyCollection(Of String)
                dirs = My.Computer.FileSystem.GetDirectories(Filter_Path, FileIO.SearchOption.SearchAllSubDirectories)
                If dirs.Count > 1000 Then
                    ' Unchecking here raises CheckedChanged again, which takes the unchecked path
                    ' and runs ApplyFilter. This call then runs ApplyFilter once more.
                    ChkSubdir.Checked = False
                    MsgBox(msg("NbSearchAllSubDir", "Number of subdirectories is too large. Please chose a directory with less number of subdirectories."), MsgBoxStyle.Exclamation, cTitel)
                End If
            Catch ex As Exception
                ' If the folders cannot be listed, for example because Filter_Path is empty or
                ' missing, the path is cleared, so ApplyFilter shows an empty grid.
                MsgBox(msg("DirectoryNotAccessible", "Access to this path is denied"), MsgBoxStyle.Exclamation, cTitel)
                Filter_Path = ""
                cbPath.Text = ""
                ChkSubdir.Checked = False
            End Try
        End If

        ApplyFilter()

    End Sub


    Private Sub cbRev_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbRev.SelectedIndexChanged

        ' Changes made before open has assigned vParent are ignored.
        If IsNothing(vParent) Then Exit Sub

        ' Index 0 lists both revisions, 1 only IODD 1.1 and 2 only IODD 1.0.1.
        Select Case cbRev.SelectedIndex
            Case 0
                Filter_RID10 = True
                Filter_RID11 = True
            Case 1
                Filter_RID11 = True
                Filter_RID10 = False
            Case 2
                Filter_RID10 = True
                Filter_RID11 = False
        End Select

        ApplyFilter()

    End Sub

    ''' <summary>
    ''' If any row is unchecked or has no value, all rows become checked. Only when every row is
    ''' checked do all become unchecked. An empty grid changes nothing.
    ''' </summary>
    Private Sub cmdSelectAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSelectAll.Click

        Dim sel0 As Boolean
        Dim sel1 As Boolean

        SelectAll = Not SelectAll
        sel1 = False
        sel0 = False

        For i = 0 To DGV.Rows.Count - 1
            ' A cell that was never set counts as unchecked.
            If Not IsNothing(DGV.Rows(i).Cells("DGV_Chk").Value) Then
                If DGV.Rows(i).Cells("DGV_Chk").Value.ToString = "False" Then sel0 = True
                If DGV.Rows(i).Cells("DGV_Chk").Value.ToString = "True" Then sel1 = True
            Else
                sel0 = True
            End If
        Next

        ' This decision replaces the toggled value from above in every branch.
        If sel0 And sel1 Then
            SelectAll = True
        ElseIf sel1 Then
            SelectAll = False
        Else
            SelectAll = True
        End If

        For i = 0 To DGV.Rows.Count - 1
            DGV.Rows(i).Cells("DGV_CHK").Value = SelectAll
        Next

    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Hiding keeps the instance and its grid; open must run again before the next use.
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Items are matched by their text, so the switch entry is compared with the same msg text used
    ''' when the menu was built.
    ''' </summary>
    Private Sub CMS_VID_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CMS_VID.ItemClicked

        Dim SelectedItem As String = e.ClickedItem.ToString

        Select Case SelectedItem

            Case msg("SwitchValueHexDec", "Switch value hex/dec")

                ' Switching only rewrites the box; Filter_VID stays as it is until CheckVID runs
                ' on Enter or Leave.
                If tbVendorId.Text = "" Then Exit Sub

                If LCase(Mid(tbVendorId.Text, 1, 2)) = "0x" Then
                    tbVendorId.Text = Val("&H" & Mid(tbVendorId.Text, 3)).ToString
                Else
                    tbVendorId.Text = "0x" & HEX4(CInt(Val(tbVendorId.Text)))
                End If



            Case Else

                ' Searches from the end for the last "(" and takes the text between it and the
                ' final character. Example: "Vendor (0x0123)" has length 15 and "(" at index 7, so
                ' Mid(s, 9, 6) gives "0x0123", which CheckVID reads as hex.
                For i = SelectedItem.Length - 1 To 0 Step -1
                    If SelectedItem(i) = "(" Then
                        tbVendorId.Text = Mid(SelectedItem, i + 2, SelectedItem.Length - i - 2)
                        Exit For
                    End If
                Next

                Filter_VID = CheckVID()
                ApplyFilter()


        End Select

    End Sub

    ''' <summary>
    ''' open adds only the switch entry to CMS_DID, so only that case is handled.
    ''' </summary>
    Private Sub CMS_DID_ItemClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles CMS_DID.ItemClicked

        Dim SelectedItem As String = e.ClickedItem.ToString

        Select Case SelectedItem

            Case msg("SwitchValueHexDec", "Switch value hex/dec")

                If tbDeviceId.Text = "" Then Exit Sub

                If LCase(Mid(tbDeviceId.Text, 1, 2)) = "0x" Then
                    tbDeviceId.Text = Val("&H" & Mid(tbDeviceId.Text, 3)).ToString
                Else
                    ' As with the vendor box, only the display changes; Filter_DID waits for
                    ' CheckDID.
                    tbDeviceId.Text = "0x" & HEX6(CInt(Val(tbDeviceId.Text)))
                End If

        End Select

    End Sub

    Private Sub cbPath_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles cbPath.KeyPress
        ' Enter commits a typed path through the same checks as the other path inputs.
        If e.KeyChar = Chr(13) Then SetNewPath(cbPath.Text)

    End Sub
    Private Sub cbPath_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles cbPath.Leave

        ' When the text equals the selected entry, SelectedIndexChanged has already applied it;
        ' only typed text is checked here.
        If Not IsNothing(cbPath.SelectedItem) Then
            If cbPath.SelectedItem.ToString = cbPath.Text Then Exit Sub
        End If

        SetNewPath(cbPath.Text)
    End Sub



    Private Sub cbPath_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cbPath.SelectedIndexChanged

        ' InitCbPath sets DoNothing while it selects an entry. Without this guard, SetNewPath
        ' would call SetLastPath, then InitCbPath, and end up back here.
        If DoNothing Then Exit Sub

        SetNewPath(cbPath.Text)
        ' SetNewPath already runs ApplyFilter, so choosing an entry fills the grid twice.
        ApplyFilter()

    End Sub


    ''' <summary>
    ''' Downloads the archive for the current IDs and lists its contents. Files at the top level of
    ''' cTempDownloads are deleted first, so the new download does not mix with old ones.
    ''' </summary>
    Private Sub cmdIOLDatabase_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdIOLDatabase.Click

        For Each zipfile As String In My.Computer.FileSystem.GetFiles(cTempDownloads)
            My.Computer.FileSystem.DeleteFile(zipfile)
        Next

        If (Filter_VID > 0) And (Filter_DID > 0) Then

            Dim IOLWebDatabase As New clsIOLWebDatabase
            Dim FileName As String
            Dim ErrorCode As Integer = 0

            FileName = cTempDownloads & "\Temp.zip"

            ' -1 means no connection and 0 means no IODD was found; any other value is taken as
            ' success.
            ErrorCode = IOLWebDatabase.LoadIODDArchive(Filter_VID, Filter_DID, Filter_RID10, Filter_RID11, FileName)

            Select Case ErrorCode
                Case -1
                    MsgBox(msg("WEBNotAvailable", "No connection to IODDfinder."), MsgBoxStyle.Information, cTitel)
                    Exit Sub
                Case 0
                    MsgBox(msg("WEBNoDevFound", "No IODD available for the specified device @ IODDFinder."), MsgBoxStyle.Information, cTitel)
                    Exit Sub
            End Select

            ' The archive is unpacked into the folder that holds the zip, and the zip is then
            ' deleted, so only the unpacked files remain.
            UnzipTo(FileName, GetPath(FileName))

            If My.Computer.FileSystem.FileExists(FileName) Then My.Computer.FileSystem.DeleteFile(FileName)

            ' The download folder is not shown in cbPath or added to the history. Filter_Path
            ' points straight to it, and cmdImport_Click does not record cTempDownloads as a
            ' recent path.
            cbPath.Text = ""

            Filter_Path = GetPath(FileName)

            ApplyFilter()

        End If
    End Sub

    ''' <summary>
    ''' Hands each checked row to the catalog interface, records the folder in the history, and
    ''' hides the form if anything was imported.
    ''' </summary>
    Private Sub cmdImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdImport.Click

        Cursor.Current = Cursors.WaitCursor

        Dim GetFile As String
        Dim GetIODD As String
        Dim Add As Boolean = False

        '########################################################################################################
        'Add files
        '########################################################################################################
        With DGV

            For i = 0 To .Rows.Count - 1

                ' Only a cell whose value prints as "True" counts; cells that were never set are
                ' skipped.
                If Not IsNothing(.Rows(i).Cells("DGV_CHK").Value) Then
                    If Not .Rows(i).Cells("DGV_CHK").Value.ToString = "True" Then
                        Continue For
                    End If
                Else
                    Continue For
                End If

                ' Filter_Path must still be the folder used by the last ApplyFilter, because the
                ' grid holds only the part below it.
                GetFile = Filter_Path & .Rows(i).Cells("DGV_Path").Value.ToString
                GetIODD = .Rows(i).Cells("DGV_IODD").Value.ToString
                vDCtg_UI.ImportDeviceTypes(GetFile, _
                                           CatalogUIInterface.eRange.IODD, _
                                           GetIODD)
                ' Add records that at least one file was handed over; the history update, hiding
                ' the form and the message below all depend on it.
                Add = True

            Next

            '########################################################################################################
            'Save history of path

            If Add And (Filter_Path <> cTempDownloads) Then SetLastPath(Filter_Path)

        End With


        '########################################################################################################
        'Exit if files added
        If Add Then
            Cursor.Current = Cursors.Default
            Me.Hide()
        Else
            ' The message appears only when there were rows to choose from; with an empty grid the
            ' form stays open and shows nothing.
            If DGV.Rows.Count > 0 Then _
            MsgBox(msg("NoFilesSeleted", "No IODDs selected. Please select to import."), MsgBoxStyle.Information, cTitel)
        End If

    End Sub

    ''' <summary>
    ''' Moves or inserts Path at the top of the history, then reloads cbPath and writes the ini.
    ''' </summary>
    Private Sub SetLastPath(ByVal Path As String)

        Dim k As Integer
        Dim J As Integer
        Dim l As Integer
        Dim M As Integer
        Dim myIni As clsIni = vParent.vIni

        k = -1

        For J = 0 To myIni.LastPathIODDImport.Length - 1

            If myIni.LastPathIODDImport(J) = Path Then
                k = J
                Exit For
            End If

        Next

        ' A new path grows the array by one while it holds fewer than ten entries; at ten, the
        ' last entry is shifted out. Example: ["A","B","C"] plus "D" gives ["D","A","B","C"].
        If k = -1 Then

            If myIni.LastPathIODDImport.Length < 10 Then
                ReDim Preserve myIni.LastPathIODDImport(myIni.LastPathIODDImport.Length)
            End If

            For l = myIni.LastPathIODDImport.Length - 1 To 1 Step -1
                myIni.LastPathIODDImport(l) = myIni.LastPathIODDImport(l - 1)
            Next

            myIni.LastPathIODDImport(0) = Path

        Else

            ' A known path at index k: entries 0 to k-1 move down one place, overwriting k.
            ' Example: "C" in ["A","B","C"] gives k=2 and ["C","A","B"].
            For M = k To 1 Step -1
                myIni.LastPathIODDImport(M) = myIni.LastPathIODDImport(M - 1)
            Next

            myIni.LastPathIODDImport(0) = Path

        End If

        Filter_Path = Path

        ' InitCbPath also drops folders that no longer exist before Write_Ini saves the list. It
        ' sets Filter_Path again from the first entry shown.
        InitCbPath()

        vParent.vIni.Write_Ini()

        myIni = Nothing

    End Sub

    ''' <summary>
    ''' Rebuilds both the stored history and cbPath so that they hold only existing folders, in
    ''' their stored order.
    ''' </summary>
    Private Sub InitCbPath()

        Dim tempPaths() As String
        Dim Path As String
        Dim myIni As clsIni = vParent.vIni

        tempPaths = myIni.LastPathIODDImport

        ' ReDim to -1 leaves a zero-length array, which the loop refills with each stored folder
        ' that still exists.
        ReDim myIni.LastPathIODDImport(-1)
        cbPath.Items.Clear()

        For Each Path In tempPaths
            If My.Computer.FileSystem.DirectoryExists(Path) Then
                ReDim Preserve myIni.LastPathIODDImport(myIni.LastPathIODDImport.Length)
                myIni.LastPathIODDImport(myIni.LastPathIODDImport.Length - 1) = Path
                cbPath.Items.Add(Path)
            End If
        Next

        myIni = Nothing

        ' The selection below would otherwise raise cbPath_SelectedIndexChanged and start
        ' SetNewPath again.
        DoNothing = True

        If cbPath.Items.Count > 0 Then
            cbPath.SelectedIndex = 0
            cbPath.Text = cbPath.Items(0).ToString
        Else
            cbPath.Text = ""
        End If

        DoNothing = False

        ' Filter_Path becomes the first existing history entry, or empty, in which case
        ' ApplyFilter shows an empty grid.
        Filter_Path = cbPath.Text


    End Sub

    ''' <summary>
    ''' A folder that exists is stored at the top of the history and listed, and focus goes to
    ''' Import.
    ''' </summary>
    Private Sub SetNewPath(ByVal NewPath As String)

        If My.Computer.FileSystem.DirectoryExists(NewPath) Then
            SetLastPath(NewPath)
            ApplyFilter()
            cmdImport.Select()
        Else
            MsgBox(msg("DirectoryNotExist", "The path is not valid"), MsgBoxStyle.Exclamation, cTitel)
            ' For a folder that does not exist, the box is rebuilt from the history, so the typed
            ' text is dropped and Filter_Path returns to the first stored folder.
            InitCbPath()
            ApplyFilter()
        End If

    End Sub

End Class
