' Shows an IODD XML file from the user data folder in a rich text box with XML syntax coloring,
' jumps to elements, text search and, when the add-in bit allows it, editing, checking and
' conversion to V1.0. The IODD setter reads the file into sIODD with LF line ends. Activate then
' starts the one-shot Timer1, which loads that text into RTB and starts Timer2. Timer2 polls:
' after an edit it copies RTB.Text back to sIODD and rebuilds ColoringList with SyntaxColoring,
' and after an edit or a scroll it paints only the spans in the visible area. Search, navigation
' and jump-to-line read sIODD, so they see an edit only after Timer2 has taken it.
Imports IOLDT_C.modCommon

Public Class ucIODD

    ''' <summary>
    ''' One colored span: a zero-based character offset into sIODD, which is also the RTB character
    ''' index, its length and the color SetVisibleColoring gives it.
    ''' </summary>
    Private Class clsColoring
        Public Start As Integer = 0
        Public Length As Integer = 0
        Public Col As Color = Color.Black
        Public Sub New(ByVal pStart As Integer, ByVal pLength As Integer, ByVal pCol As Color)
            Me.Start = pStart
            Me.Length = pLength
            Me.Col = pCol
        End Sub
    End Class

    ''' <summary>
    ''' Current text with LF line ends. SyntaxColoring offsets, search positions and navigation all
    ''' index into it, and Timer2 replaces it with RTB.Text after each edit.
    ''' </summary>
    Private sIODD As String = ""
    ''' <summary>
    ''' Full path of the file on disk; TS_Check writes to it and hands it to the checker. After a
    ''' conversion it points into the Temp folder instead.
    ''' </summary>
    Private vIODD As String = ""
    ''' <summary>
    ''' Text exactly as last read from disk, with its original line ends, kept so TS_Check writes
    ''' only when the text has really changed.
    ''' </summary>
    Private sIODDlast As String = ""
    ''' <summary>
    ''' File name as given to the IODD setter; Revert reads it again, which also drops the Temp path
    ''' a conversion set.
    ''' </summary>
    Private orgIODDFileName As String = ""
    Private IODDEdit As Boolean = False
    ''' <summary>
    ''' Edit mode toggled by TS_Edit; while False RTB is read-only and the edit buttons are
    ''' disabled.
    ''' </summary>
    Private IODDEditingEnabled As Boolean = False
    Private WithEvents Checker As clsChecker

    Private Const EM_SETTABSTOPS As Integer = &HCB
    ''' <summary>
    ''' Spans from the last SyntaxColoring pass, in ascending start order because SetColoring
    ''' refuses any span that starts before the previous one.
    ''' </summary>
    Private ColoringList() As clsColoring = {}
    ''' <summary>
    ''' Set on any RTB text change and by the IODD setter; Timer2 clears it after recoloring.
    ''' </summary>
    Private RTB_TextChanged_Indicator As Boolean = False
    ''' <summary>
    ''' Set on a vertical scroll so that Timer2 repaints the newly visible area.
    ''' </summary>
    Private vScrollIndicator As Boolean = False
    ''' <summary>
    ''' Zero-based start of every match of the last search, in text order; SearchIndex selects the
    ''' one shown.
    ''' </summary>
    Private SearchPos() As Integer = {}
    Private SearchIndex As Integer = 0
    Private SearchTextLength As Integer = 0

    Public Sub New()
        ' Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()
        ' Tab stops every 20 pixels for the XML text.
        RTB.SelectionTabs = {20, 40, 60, 80, 100, 120, 140, 160, 180, 200}
        ' Mono sizes a search box that is created on a hidden tab to nothing; it keeps its designed width.
        TS_Search_TB.TextBox.MinimumSize = New Size(100, 0)
        ' The checker output pane stays hidden until TS_Check opens it; most toolbar actions hide
        ' it again.
        SplitContainer1.Panel2Collapsed = True

        ' Editing, checking, saving and conversion exist only when this add-in bit is set;
        ' otherwise their buttons are hidden and the control only views the file.
        If (Custom.AddIn.C8() And IOLDT_C.modCommon.Custom.AddIn.CustomIODDEditor) > 0 Then
            IODDEdit = True
            ' Edit buttons start disabled until TS_Edit turns edit mode on.
            EnableEditButtons(False)
            Checker = New clsChecker(tbOutput)
        Else
            TS_Edit.Visible = False
            TS_Check.Visible = False
            TS_Convert10.Visible = False
            TS_Save.Visible = False
            TS_Open.Visible = False
            TS_Revert.Visible = False
            TS_Sep3.Visible = False
        End If

        Init_tbOutput()
    End Sub

    ''' <summary>
    ''' Starts Timer1, which shows sIODD in RTB; call it after setting IODD.
    ''' </summary>
    Public Sub Activate()
        Timer1.Enabled = True
    End Sub

    ''' <summary>
    ''' Stops both timers, so neither loading nor polling recolor runs until Activate is called
    ''' again.
    ''' </summary>
    Public Sub deactivate()
        Timer1.Enabled = False
        Timer2.Enabled = False
    End Sub

    Private Sub EnableEditButtons(ByVal enable As Boolean)
        TS_Check.Enabled = enable
        TS_Save.Enabled = enable
        TS_Open.Enabled = enable
        TS_Revert.Enabled = enable
        ' Conversion is offered only in edit mode and only for a file whose name contains
        ' -IODD1.1.xml.
        TS_Convert10.Enabled = enable And (InStr(tbIODD.Text, "-IODD1.1.xml") > 0)
    End Sub

    ''' <summary>
    ''' Write-only: reads the named file from the Devices\IO-Link user folder but does not touch
    ''' RTB; Timer1 shows it later. A missing file makes ReadAllText throw.
    ''' </summary>
    Public WriteOnly Property IODD() As String
        Set(ByVal value As String)
            vIODD = PathUserData & "\Devices\IO-Link\" & value
            sIODD = My.Computer.FileSystem.ReadAllText(vIODD)
            sIODDlast = sIODD

            tbIODD.Text = value
            orgIODDFileName = value
            tbRow.Text = "0"

            ' CRLF becomes LF so that offsets into sIODD match RTB character indexes, as RTB keeps
            ' LF-only line ends.
            CRLF2CR(sIODD)
            ' Makes the next Timer2 tick rebuild the coloring for the new text.
            RTB_TextChanged_Indicator = True
        End Set
    End Property

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Timer1.Enabled = False
        '1. Focussierung auf ToolStrip, sodaß das RichtxtBox keinen Focus hat und somit nicht scroll kann. 
        TS.Focus()

        '2. Anzeige der XML Datei
        RTB.Clear()
        RTB.Text = sIODD

        '3. Syntax Label im Anzeigebreich sichtbaren Text (sofern vorhanden) einfärben.
        SetVisibleColoring()
        ' Caret back to the start, because SetVisibleColoring leaves the last painted span
        ' selected.
        RTB.SelectionStart = 0
        RTB.SelectionLength = 0

        ' Polling starts only once the text is in RTB, so Timer2 never copies a stale RTB back
        ' into sIODD.
        Timer2.Enabled = True
    End Sub

    ''' <summary>
    ''' Coloring works by moving the selection. So when RTB has focus, the selection is saved and
    ''' focus goes to the toolbar so RTB does not scroll to each span. Both are restored afterwards.
    ''' </summary>
    Private Sub TriggerSetVisibleColoring()
        If RTB.Focused Then
            Dim SelStart As Integer = RTB.SelectionStart
            Dim SelLenght As Integer = RTB.SelectionLength
            TS.Focus()
            SetVisibleColoring()
            RTB.SelectionStart = SelStart
            RTB.SelectionLength = SelLenght
            RTB.Focus()
        Else
            SetVisibleColoring()
        End If
    End Sub

    ''' <summary>
    ''' Polling tick: it disables itself while working and re-enables at the end, so a long
    ''' SyntaxColoring pass never overlaps the next tick.
    ''' </summary>
    Private Sub Timer2_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer2.Tick
        Timer2.Enabled = False

        '1. Syntax Label auf Text dort anwenden, wo dieser durch den User verändert wurde.
        If RTB_TextChanged_Indicator Then
            ' Edits enter sIODD only here; search, navigation and jump-to-line see them from this
            ' point on.
            sIODD = RTB.Text
            ' Syntax Label auf Text dort anwenden, wo dieser durch den User verändert wurde.
            Cursor = Cursors.WaitCursor
            SyntaxColoring(sIODD)
            Cursor = Cursors.Default
        End If

        '2. Syntax Label im Anzeigebreich sichtbaren Text (sofern vorhanden) einfärben.
        If vScrollIndicator Or RTB_TextChanged_Indicator Then TriggerSetVisibleColoring()
        vScrollIndicator = False
        RTB_TextChanged_Indicator = False

        Timer2.Enabled = True
    End Sub

    ''' <summary>
    ''' Paints only the characters between the top-left and bottom-right corners of RTB: first all
    ''' black, then each ColoringList span that overlaps that range, so the cost follows the visible
    ''' size, not the file size.
    ''' </summary>
    Private Sub SetVisibleColoring()
        With RTB
            'Von oben links bis unten rechts Sichtbaren Bereich ermitteln
            Dim Start As Integer = .GetCharIndexFromPosition(New System.Drawing.Point(0, 0))
            Dim [Stop] As Integer = RTB.GetCharIndexFromPosition(New System.Drawing.Point(RTB.Width, RTB.Height))
            'Sichtbaren Bereich einfärben (erstmal alles auf black)
            RTB.SelectionStart = Start
            RTB.SelectionLength = [Stop] - Start
            RTB.SelectionColor = Color.Black
            'Syntaxbereiche so einfärben, daß sie überschneidungsfrei im sichtbaren Bereich liegen.
            For Each coloring As clsColoring In ColoringList
                ' Example: visible range 100 to 400; a span at 90 of length 15 ends at 105, which
                ' is at least 100, so it is painted; a span at 400 is not below 400 and is
                ' skipped.
                If (coloring.Start + coloring.Length >= Start) And (coloring.Start < [Stop]) Then
                    RTB.SelectionStart = coloring.Start
                    RTB.SelectionLength = coloring.Length
                    RTB.SelectionColor = coloring.Col
                End If
            Next
        End With
    End Sub

    Private Sub RTB_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB.TextChanged
        RTB_TextChanged_Indicator = True
    End Sub

    ''' <summary>
    ''' Moves focus off RTB when the pointer's screen X exceeds RTB width minus 24, then flags the
    ''' scroll for Timer2.
    ''' </summary>
    Private Sub RTB_VScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB.VScroll
        Dim xPos As Integer = System.Windows.Forms.Cursor.Position.X
        If xPos > RTB.Width - 24 Then SplitContainer1.Panel1.Focus()
        vScrollIndicator = True
    End Sub

    ''' <summary>
    ''' Replaces CRLF pairs with LF in place; a lone CR stays as it is.
    ''' </summary>
    Private Sub CRLF2CR(ByRef sIODD As String)

        Dim CRLF As String = vbCrLf

        sIODD = sIODD.Replace(CRLF, vbLf)

    End Sub

    ''' <summary>
    ''' Rebuilds ColoringList from scratch in one pass. Each branch hands i to SetColoring, which
    ''' moves i past the span it records; the i -= 1 at the end of a branch undoes the For loop's
    ''' own step, so scanning resumes right after the tag. Any False from SetColoring, at the end of
    ''' text or on a rejected span, ends the whole scan and leaves later text uncolored.
    ''' </summary>
    Private Sub SyntaxColoring(ByRef sIODD As String)

        ColoringList = {}
        Dim KeepStartKomment As Integer = 0
        Dim KeepStartElement As Integer = 0
        Dim StartElement As Integer = 0

        For i As Integer = 0 To sIODD.Length - 1
            ' Example: '<?xml ?>' at 0: GetLenTo gives 6, and adding 2 for '?>' colors all 8
            ' characters dark green.
            If Mid(sIODD, i + 1, 2) = "<?" Then
                KeepStartKomment = GetLenTo(i, "?>")
                If SetColoring(i, KeepStartKomment + 2, Color.DarkGreen, "Coding") Then i -= 1 Else Exit For
            ElseIf Mid(sIODD, i + 1, 4) = "<!--" Then
                If SetColoring(i, 4, Color.Blue, "Comment") = False Then Exit For
                KeepStartKomment = GetLenTo(i, "-->")
                If SetColoring(i, KeepStartKomment, Color.Green, "") = False Then Exit For
                If SetColoring(i, 3, Color.Blue, "") = False Then Exit For
                i -= 1
            ElseIf Mid(sIODD, i + 1, 2) = "</" Then
                If SetColoring(i, 2, Color.Blue, "End Element") = False Then Exit For
                KeepStartKomment = GetLenTo(i, ">")
                If SetColoring(i, KeepStartKomment, Color.DarkRed, "") = False Then Exit For
                If SetColoring(i, 1, Color.Blue, "") = False Then Exit For
                i -= 1
            ElseIf Mid(sIODD, i + 1, 1) = "<" Then
                If SetColoring(i, 1, Color.Blue, "Element") = False Then Exit For
                KeepStartKomment = GetLenTo(i, " ")
                KeepStartElement = GetLenTo(i, ">")
                If KeepStartKomment > KeepStartElement Then
                    'Das <element> hat keine Attribute
                    If SetColoring(i, KeepStartElement, Color.DarkRed, "") = False Then Exit For
                    If SetColoring(i, 1, Color.Blue, "") = False Then Exit For
                Else
                    'Das <element> hat Attribute
                    If SetColoring(i, KeepStartKomment, Color.DarkRed, "") = False Then Exit For
                    ' Each pass colors one attribute: name red, '="' blue, the value skipped, the
                    ' closing quote blue. It leaves at '>' or '/>'; anything else starts the next
                    ' attribute.
                    Do
                        SkippFill(i)
                        KeepStartKomment = GetLenTo(i, "=" & Chr(34))
                        If SetColoring(i, KeepStartKomment, Color.Red, "Attribute") = False Then Exit For
                        If SetColoring(i, 2, Color.Blue, "") = False Then Exit For
                        KeepStartKomment = GetLenTo(i, Chr(34))
                        ' i jumps over the value without coloring it, so values stay black; an
                        ' empty value gives offset 0 and the closing quote is the next character
                        ' colored.
                        i = i + KeepStartKomment
                        If SetColoring(i, 1, Color.Blue, "") = False Then Exit For
                        SkippFill(i)
                        If Mid(sIODD, i + 1, 1) = ">" Then
                            If SetColoring(i, 1, Color.Blue, "") = False Then Exit For
                            i -= 1
                            Exit Do
                        Else
                            If Mid(sIODD, i + 1, 2) = "/>" Then
                                If SetColoring(i, 2, Color.Blue, "") = False Then Exit For
                                i -= 1
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Moves Start past spaces, tabs, LF and CR; if the text ends in whitespace it stops on the
    ''' last character and returns False.
    ''' </summary>
    Private Function SkippFill(ByRef Start As Integer) As Boolean
        Do
            Select Case CStr(sIODD(Start))
                Case " ", vbTab, vbLf, vbCr
                    If Start = sIODD.Length - 1 Then Return False
                    Start += 1
                Case Else
                    Exit Do
            End Select
        Loop
        Return True
    End Function

    ''' <summary>
    ''' Zero-based distance from Start to the next occurrence of txt, counting Start itself; -1 when
    ''' txt does not occur. Example: text '&lt;a b&gt;', Start 1, txt ' ': Mid gives 'a b&gt;',
    ''' InStr gives 2, result 1.
    ''' </summary>
    Private Function GetLenTo(ByVal Start As Integer, ByVal txt As String) As Integer
        Return InStr(Mid(sIODD, Start + 1), txt) - 1
    End Function

    ''' <summary>
    ''' Records a span and moves start past it. Rejects a span that is empty, runs past the end or
    ''' starts before the previous accepted span, which keeps ColoringList ascending. It also
    ''' returns False after recording a span that reaches the last character, so the scan stops
    ''' there. Example: text length 10, start 8, length 2: accepted, start becomes 10, and 10 &lt;=
    ''' 9 fails.
    ''' </summary>
    Private Function SetColoring(ByRef start As Integer, ByVal length As Integer, ByVal col As Color, titel As String) As Boolean
        ' Static: it holds the previous span start across calls, and the first span of a new scan
        ' (start 0, or an empty ColoringList) resets it.
        Static startcheck As Integer
        'For chk syntax
        If start = 0 Or ColoringList.Length = 0 Then startcheck = 0
        If length < 1 Or start + length > sIODD.Length Then Return False
        If start < startcheck Then Return False
        startcheck = start
        'End For chk syntax

        ReDim Preserve ColoringList(ColoringList.Length)
        ColoringList(ColoringList.Length - 1) = New clsColoring(start, length, col)

        'Quick and Dirty solution to check syntax incl. coloring
        'for debugging purposes. Enter here a stopp by Debug.Print or a MsgBox()
        'if you want to check by single stepping
        Dim s As String = Mid(sIODD, start + 1, length)
        'End debugging

        start += length
        Return start <= sIODD.Length - 1
    End Function

    Private Sub RTB_SelectionChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB.SelectionChanged
        Dim actIndex As Integer = RTB.SelectionStart
        ' RTB counts lines from 0; the row box shows them from 1.
        Dim actRow As Integer = RTB.GetLineFromCharIndex(actIndex) + 1
        tbRow.Text = actRow.ToString
    End Sub

    Private Sub TS_Navi_IODevice_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_IODevice.Click
        NaviTo("<IODevice")
    End Sub

    Private Sub TS_Navi_DeviceIdentity_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_DeviceIdentity.Click
        NaviTo("<DeviceIdentity")
    End Sub

    Private Sub TS_Navi_Features_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Navi_Features.Click
        NaviTo("<Features")
    End Sub

    Private Sub TS_Navi_DatatypeCollection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Navi_DataTypeCollection.Click
        NaviTo("<DatatypeCollection")
    End Sub

    Private Sub TS_Navi_VariableCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_VariableCollection.Click
        NaviTo("<VariableCollection")
    End Sub

    Private Sub TS_Navi_ProcessDataCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_ProcessDataCollection.Click
        NaviTo("<ProcessDataCollection")
    End Sub

    Private Sub TS_Navi_ErrorTypeCollection_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Navi_ErrortypeCollection.Click
        NaviTo("<ErrorTypeCollection")
    End Sub

    Private Sub TS_Navi_EventCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_EventCollection.Click
        NaviTo("<EventCollection")
    End Sub

    Private Sub TS_Navi_ProcessDataRefCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_ProcessDataRefCollection.Click
        NaviTo("<ProcessDataRefCollection")
    End Sub

    Private Sub TS_Navi_MenuCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_MenuCollection.Click
        NaviTo("<MenuCollection")
    End Sub

    Private Sub TS_Navi_CommNetworkProfile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_CommNetworkProfile.Click
        NaviTo("<CommNetworkProfile")
    End Sub

    Private Sub TS_Navi_ExternalTextCollection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Navi_ExternalTextCollection.Click
        NaviTo("<ExternalTextCollection")
    End Sub

    Private Sub NaviTo(ByVal ElementName As String)
        ' Case-sensitive search for the first occurrence of the tag text; InStr is one-based,
        ' hence pos - 1 below.
        Dim pos As Integer = InStr(sIODD, ElementName)
        If pos > 0 Then
            RTB.SelectionStart = pos - 1
            RTB.ScrollToCaret()
            RTB.Select()
        Else
            MsgBox(msg("IODDEditor_ElementNotExist", "The element doesn't exist"), vbOKOnly + vbInformation, cTitel)
        End If
    End Sub

    Private Sub TS_Search_TB_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TS_Search_TB.KeyPress
        ' Enter in the search box runs the search.
        If CStr(e.KeyChar) = vbCr Then TS_Search_Click(Nothing, Nothing)
    End Sub

    Private Sub TS_Search_TB_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TS_Search_TB.TextChanged
        ' A changed search text drops the old matches, so fw and bw cannot step to stale
        ' positions.
        SearchPos = {}
        SearchIndex = 0
    End Sub

    ''' <summary>
    ''' Collects every case-insensitive match in sIODD, selects the first and sets the step buttons.
    ''' An empty search text leaves the matches as they were.
    ''' </summary>
    Private Sub TS_Search_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Search.Click
        If TS_Search_TB.Text = "" Then
            'nothing
        Else
            SearchPos = {}
            SearchIndex = 0
            SearchTextLength = TS_Search_TB.Text.Length

            Dim pos As Integer = 0
            Dim start As Integer = 0

            Do
                ' Each search starts one character after the previous match start, so overlapping
                ' matches count. Example: 'abcabc' for 'bc': pos 2 stores 1, then 'cabc' gives pos
                ' 3, start 5, stores 4, then 'c' gives 0 and the loop ends.
                pos = InStr(UCase(Mid(sIODD, start + 1)), UCase(TS_Search_TB.Text))
                If pos > 0 Then
                    start = start + pos
                    ReDim Preserve SearchPos(SearchPos.Length)
                    SearchPos(SearchPos.Length - 1) = start - 1
                End If
            Loop Until pos <= 0

            If SearchPos.Length > 0 Then
                RTB.SelectionStart = SearchPos(0)
                RTB.SelectionLength = SearchTextLength
                RTB.ScrollToCaret()
                RTB.Select()
            End If
        End If
        Search_FW_BW_Ctrl()
    End Sub

    ''' <summary>
    ''' Back is possible past the first match, forward before the last one; with no matches both are
    ''' off.
    ''' </summary>
    Private Sub Search_FW_BW_Ctrl()
        TS_Search_bw.Enabled = SearchIndex > 0
        TS_Search_fw.Enabled = SearchIndex < SearchPos.Length - 1
    End Sub

    Private Sub TS_Search_bw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Search_bw.Click
        If SearchIndex > 0 Then
            SearchIndex -= 1
            RTB.SelectionStart = SearchPos(SearchIndex)
            RTB.SelectionLength = SearchTextLength
            RTB.ScrollToCaret()
            RTB.Select()
        End If
        Search_FW_BW_Ctrl()
    End Sub

    Private Sub TS_Search_fw_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Search_fw.Click
        If SearchIndex < SearchPos.Length - 1 Then
            SearchIndex += 1
            RTB.SelectionStart = SearchPos(SearchIndex)
            RTB.SelectionLength = SearchTextLength
            RTB.ScrollToCaret()
            RTB.Select()
        End If
        Search_FW_BW_Ctrl()
    End Sub

    ''' <summary>
    ''' Sets 32 tab stops in tbOutput with EM_SETTABSTOPS, whose units are dialog template units,
    ''' four to an average character width. Each stop is (i+1)*16 units, so stops fall every four
    ''' characters: 16, 32, 48 and so on.
    ''' </summary>
    Private Sub Init_tbOutput()
        Dim nTabs As Integer = 4
        Dim Tabs(31) As Integer
        For i As Integer = 0 To Tabs.Length - 1
            Tabs(i) = ((i + 1) * nTabs) * 4
        Next
        ' The message takes the stop count in wParam and the address of the first stop in lParam,
        ' which the ByRef first element supplies.
        SendMessage(tbOutput.Handle, EM_SETTABSTOPS, Tabs.Length, Tabs(0))
        tbOutput.Refresh()
    End Sub

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, _
                                    ByVal wMsg As Integer, _
                                    ByVal wParam As Integer, _
                                    ByRef lParam As Integer) As Integer

    ''' <summary>
    ''' While Timer1 is still pending, RTB does not yet hold sIODD, so its text is not taken. The
    ''' output pane is opened before the check runs.
    ''' </summary>
    Private Sub TS_Check_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Check.Click
        If Not My.Computer.FileSystem.DirectoryExists(PathUserData & "\Temp") Then
            MkDir(PathUserData & "\Temp")
        End If
        ' The checker reads from disk. An edit not yet taken by Timer2 is taken here; an unedited
        ' text is the file as read, which keeps its bytes (line ends, encoding).
        If RTB_TextChanged_Indicator And Not Timer1.Enabled Then sIODD = RTB.Text
        ' sIODDlast is compared with LF line ends, as sIODD has them; an unchanged text is not
        ' rewritten.
        If sIODD <> sIODDlast.Replace(vbCrLf, vbLf) Then My.Computer.FileSystem.WriteAllText(vIODD, sIODD, False)
        SplitContainer1.Panel2Collapsed = False
        Checker.Activate()
        Checker.Check(vIODD)
    End Sub

    ''' <summary>
    ''' Takes the output line around the caret, between the nearest LF characters, and moves RTB to
    ''' the line number it reports. Lines lacking ' line ', ' column ' or a warning, error or
    ''' validation marker are ignored.
    ''' </summary>
    Private Sub tbOutput_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbOutput.DoubleClick
        Dim line As String = ""
        Dim text As String = tbOutput.Text
        Dim lineStart As Integer = 0
        Dim lineEnd As Integer = text.Length
        For pos As Integer = tbOutput.SelectionStart To text.Length - 1
            If text(pos) = ControlChars.Lf Then
                lineEnd = pos
                Exit For
            End If
        Next
        For pos As Integer = tbOutput.SelectionStart - 1 To 0 Step -1
            If text(pos) = ControlChars.Lf Then
                lineStart = pos
                Exit For
            End If
        Next
        line = Mid(text, lineStart + 1, lineEnd - lineStart)
        If InStr(line, " line ") <= 0 Then Exit Sub
        If InStr(line, " column ") <= 0 Then Exit Sub
        If (InStr(line, " : warning : ") <= 0) And (InStr(line, " : error : ") <= 0) And (InStr(line, "Validation Error:") <= 0) Then Exit Sub

        Dim vLine As Integer = CInt(Val(Mid(line, InStr(line, "line ") + 5)))
        RTB.SelectionStart = GetPosition(sIODD, vLine)
        RTB.ScrollToCaret()

    End Sub

    Private Function GetPosition(ByRef text As String, ByVal line As Integer) As Integer
        If line <= 1 Then Return 0
        Dim actLine As Integer = 1
        For pos As Integer = 0 To text.Length - 1
            If text(pos) = ControlChars.Lf Then actLine += 1
            If line = actLine Then Return pos + 1
        Next
        ' A line number past the end lands on the last character.
        Return text.Length - 1
    End Function

    ''' <summary>
    ''' Toggles edit mode: icon, RTB read-only and the edit buttons follow IODDEditingEnabled, and
    ''' the output pane closes.
    ''' </summary>
    Private Sub TS_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Edit.Click
        If IODDEditingEnabled Then
            IODDEditingEnabled = False
            TS_Edit.Image = My.Resources.Edit
            RTB.ReadOnly = True
        Else
            IODDEditingEnabled = True
            TS_Edit.Image = My.Resources.Edit_Active
            RTB.ReadOnly = False
        End If
        EnableEditButtons(IODDEditingEnabled)
        SplitContainer1.Panel2Collapsed = True
    End Sub

    Private Sub TS_Save_SubstituteInDatabase_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Save_SubstituteInDatabase.Click
        SplitContainer1.Panel2Collapsed = True
    End Sub

    Private Sub TS_Save_SaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Save_SaveAs.Click
        SplitContainer1.Panel2Collapsed = True
    End Sub

    Private Sub TS_Open_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Open.Click
        SplitContainer1.Panel2Collapsed = True
    End Sub

    ''' <summary>
    ''' On success the converted text replaces sIODD, and vIODD moves to the Temp folder under the
    ''' converted name, so Check writes there and the original file stays unchanged.
    ''' </summary>
    Private Sub TS_Convert10_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Convert10.Click
        Dim convertIODD As New clsIODDConvert
        Dim ResultIODD As String = ""
        Select Case convertIODD.GetIODDV10(sIODD, ResultIODD)
            Case clsIODDConvert.eError.noCompatibility
                MsgBox(msg("ConvertIODD10_NoCompatibility", "The Device is not compatible to IO-Link V1.0. Please set the attribute 'compatibleWith=" & Chr(34) & "V1.0" & Chr(34) & "' " & _
                                                    "in 'CommunicationProfile'."), vbOKOnly + vbExclamation, cTitel)
            Case clsIODDConvert.eError.notV11
                MsgBox(msg("ConvertIODD10_NotV11", "Conversion canceled. Only IODD V1.1 can be converted to V1.0.1."), vbOKOnly + vbExclamation, cTitel)
            Case Else
                sIODD = ResultIODD
                tbIODD.Text = convertIODD.GetIODDV10Name(tbIODD.Text)
                vIODD = PathUserData & "\Temp\" & tbIODD.Text
                tbRow.Text = "0"
                RTB.Clear()
                RTB.Text = sIODD
                ' Syntax Label auf Text dort anwenden, wo dieser durch den User verändert wurde.
                SyntaxColoring(sIODD)
                ' Timer1 loads RTB again and paints the visible spans found above.
                Timer1.Enabled = True
        End Select
    End Sub

    Private Sub TS_Revert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TS_Revert.Click
        SplitContainer1.Panel2Collapsed = True
        ' Reads the original file again, which also restores vIODD if a conversion had moved it to
        ' Temp.
        IODD = orgIODDFileName
        ' The text read goes on screen at once, before Timer2 would take the edited one back from RTB.
        RTB.Text = sIODD
    End Sub

End Class
