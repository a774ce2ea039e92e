' Runs the external IODD checker through a clsShell and streams its replies into a text box.
' Activate creates the shell and starts a 100 ms timer. Check picks the checker executable from
' the file name and sends one command line. Each tick then moves the text gathered by the shell's
' reader threads into the box. After 30 quiet ticks, about three seconds without new text,
' Deactivate stops the timer and closes the shell, so Activate must run again before the next
' Check.
Imports System.Windows.Forms
Imports IOLDT_C
Public Class clsChecker
    'Diese Klasse steuert den Checker über die Kommandozeile
    'Revision: 16.08.2011
    Private PShell As clsShell
    ''' <summary>
    ''' Each flag adds one switch to the command built in Check; the constructor turns the Xerces
    ''' flag on when XercesExist finds the parser files.
    ''' </summary>
    Private CHK_CheckWithXerces As Boolean = False
    Private CHK_DisableWarnings As Boolean = False
    Private CHK_ShowAllTestCases As Boolean = False
    Private CHK_EnableWriteStamp As Boolean = False
    Private CHK_CheckOnlyCRC As Boolean = False
    Private WithEvents timer1 As New System.Windows.Forms.Timer With {.Interval = 100, .Enabled = False}
    Private tbOutput As TextBox
    ''' <summary>
    ''' Number of quiet ticks allowed; timeout counts down from it and is reset by Activate and by
    ''' every tick that brings text.
    ''' </summary>
    Private cTimeout As Integer = 30
    Private timeout As Integer = cTimeout
    Public Sub New(ByRef ptbOutput As TextBox)
        tbOutput = ptbOutput

        If XercesExist() Then CHK_CheckWithXerces = True
    End Sub
    Public Sub Activate()
        ' A fresh shell is needed on each activation because Deactivate closes the previous one.
        PShell = New clsShell
        PShell.TextToAdd = ""
        timeout = cTimeout
        timer1.Enabled = True
    End Sub
    Public Sub Deactivate()
        timer1.Enabled = False
        PShell.close()
    End Sub
    Private Sub timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles timer1.Tick
        ' Pending text is taken and cleared in one step, under the lock of the shell's reader
        ' threads, so each line is appended once.
        Dim Txt As String
        SyncLock PShell
            Txt = PShell.TextToAdd
            PShell.TextToAdd = ""
        End SyncLock
        If Txt <> "" Then 'Es kamen neue Informationen
            tbOutput.AppendText(Txt)
            ' Moving the caret to the end before ScrollToCaret keeps the newest line in view.
            tbOutput.SelectionStart = tbOutput.Text.Length
            tbOutput.ScrollToCaret()
            timeout = cTimeout
        Else 'Es kam keine Neue Information vom Schell
            ' With cTimeout 30 and a 100 ms interval, 30 empty ticks in a row, about 3 s, end the
            ' session.
            timeout = timeout - 1
            If timeout <= 0 Then Deactivate()
        End If
    End Sub

    Private Function XercesExist() As Boolean
        If My.Computer.FileSystem.FileExists(My.Application.Info.DirectoryPath & "\Checker\Xerces\DOMCount.exe") = False Then Return False

        Dim Files As Collections.ObjectModel.ReadOnlyCollection(Of String)
        Files = My.Computer.FileSystem.GetFiles(My.Application.Info.DirectoryPath & "\Checker\Xerces\", FileIO.SearchOption.SearchTopLevelOnly, "xerces-c_*.dll")
        If Files.Count = 0 Then Return False

        For Each File As String In Files
            ' Needs DOMCount.exe plus a xerces-c_*.dll whose name, as GetFile returns it, has the
            ' template's length of 16 characters; if every match has another length, the result is
            ' False.
            If GetFile(File).Length = Len("xerces-c_X_Y.dll") Then
                Return True
            End If
        Next
        Return False
    End Function

    ''' <summary>
    ''' Clears the box first, so an empty name or an unknown version leaves it blank. PShell only
    ''' exists after Activate, so Activate must come first.
    ''' </summary>
    Public Sub Check(ByVal file As String)
        tbOutput.Text = ""
        If file <> "" Then
            If My.Computer.FileSystem.FileExists(file) Then
                'Testen ob Iodd 1.01 oder 1.1
                Dim cmd As String = ""
                ' The checker is chosen by a substring of the path, e.g. "Dev-IODD1.1.xml" goes to
                ' the V1.1 checker. A name with neither marker ends the call without a message.
                If InStr(file, "IODD1.0.1") > 0 Then
                    cmd = """" & My.Application.Info.DirectoryPath & "\Checker\Checker IODD V1.0.1\IODDChecker.exe"" "
                ElseIf InStr(file, "IODD1.1") > 0 Then
                    cmd = """" & My.Application.Info.DirectoryPath & "\Checker\Checker IODD V1.1\IODDChecker.exe"" "
                Else
                    Exit Sub
                End If
                ' Both the executable path and the file are wrapped in quotes so paths with spaces
                ' stay one argument each.
                cmd = cmd & """" & file & """"
                If CHK_CheckOnlyCRC Then cmd = cmd & " -crc"
                ' The Xerces path is relative, so it depends on the shell's current directory.
                If CHK_CheckWithXerces Then cmd = cmd & " -xe -xp"".\Checker\Xerces"""
                If CHK_DisableWarnings Then cmd = cmd & " -w"
                If CHK_EnableWriteStamp Then cmd = cmd & " -s"
                If CHK_ShowAllTestCases Then cmd = cmd & " -p"
                PShell.Command(cmd)
            Else
                tbOutput_Message("File not found")
            End If
        End If

    End Sub

    Private Sub tbOutput_Message(ByVal text As String)
        tbOutput.Text = text
    End Sub

End Class
