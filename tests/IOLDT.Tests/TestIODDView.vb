Imports IOLDT_C
Imports IOLDT_GUI
Imports Xunit

Public Class TestIODDView
    Private Const V11 As String = "Simtek-TS100-20240101-IODD1.1.xml"

    ' The IODD view in a window over a catalog file of a fresh user data folder, with the checker
    ' stand-ins next to the program and cmd on PATH, as the README's start command has them.
    Private Shared Function Open(ByVal Text As String, ByRef File As String) As ucIODD
        PathUserData = IO.Path.GetDirectoryName(TestIODD.TempFile("x", ""))
        File = IO.Path.Combine(PathUserData, "Devices", "IO-Link", V11)
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(File))
        IO.File.WriteAllText(File, Text)
        Dim Checker As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "bin", "Checker"))
        My.Computer.FileSystem.CopyDirectory(Checker, IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Checker"), True)
        If Not Environment.GetEnvironmentVariable("PATH").Contains(Checker) Then Environment.SetEnvironmentVariable("PATH", Checker & IO.Path.PathSeparator & Environment.GetEnvironmentVariable("PATH"))
        Dim View As New ucIODD With {.Dock = DockStyle.Fill}
        Dim F As New Form With {.Width = 900, .Height = 600}
        F.Controls.Add(View)
        F.Show()
        View.IODD = V11
        View.Activate()
        View.TS_Edit.PerformClick()
        View.TS_Check.PerformClick()
        Assert.True(TestMasterView.Until(Function() View.tbOutput.Text.Contains(" error(s)")))
        Return View
    End Function

    <Fact>
    Public Sub CheckOfAGoodIODDKeepsTheCatalogFile()     ' with CRLF line ends
        Dim File As String = Nothing
        Dim View As ucIODD = Open(TestDeviceCatalog.Restamp(IO.File.ReadAllText(TestIODD.Data(V11)).Replace(vbLf, vbCrLf)), File)
        Assert.Contains("0 error(s)", View.tbOutput.Text)
        Assert.Equal(clsErr.Code.NoError, New clsCRC().CheckCRC(IO.File.ReadAllBytes(File), 0))
        ' an edit, taken by the view, is reverted to the file's text
        View.RTB.Text = View.RTB.Text.Replace("<DeviceFunction>", "<xDeviceFunction>")
        TestMasterView.Until(Function() False, 1.5)
        View.TS_Revert.PerformClick()
        TestMasterView.Until(Function() False, 1.5)
        Assert.DoesNotContain("xDeviceFunction", View.RTB.Text)
    End Sub

    <Fact>
    Public Sub CheckOfABrokenIODDFindsTheLine()
        Dim File As String = Nothing
        Dim View As ucIODD = Open(IO.File.ReadAllText(TestIODD.Data(V11)).Replace("<Menu id=""M_Param"">", "<Menux id=""M_Param"">"), File)
        Dim Finding As String = View.tbOutput.Lines.First(Function(l) l.Contains(" : error : "))
        Assert.Contains(" line 91 column 13 : error : ", Finding)
        Assert.Contains(vbLf & "2 error(s)", View.tbOutput.Text)
        ' a double click on the finding goes to its line
        View.tbOutput.SelectionStart = View.tbOutput.Text.IndexOf(Finding) + 2
        TestMasterView.Raise(View.tbOutput, "OnDoubleClick", EventArgs.Empty)
        Assert.Equal(90, View.RTB.GetLineFromCharIndex(View.RTB.SelectionStart))
    End Sub
End Class
