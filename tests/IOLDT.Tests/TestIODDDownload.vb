Imports IOLDT_GUI
Imports Xunit

Public Class TestIODDDownload
    <Fact>
    Public Sub ArchiveOfAKnownDeviceAndNoneOfAnUnknown()
        ' An empty picture file named after the device creates the fresh folder that the service
        ' will serve from.
        Dim Folder As String = IO.Path.GetDirectoryName(TestIODD.TempFile("Simtek-TS100-pic.png", ""))
        ' Data("x.xml") only serves to find the data folder; all its files are copied next to the
        ' picture.
        For Each f In IO.Directory.GetFiles(IO.Path.GetDirectoryName(TestIODD.Data("x.xml")))
            IO.File.Copy(f, IO.Path.Combine(Folder, IO.Path.GetFileName(f)))
        Next
        ' Port 0 lets the system pick a free loopback port, which is read and then released so the
        ' service can bind it.
        Dim Free As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        Free.Start()
        Dim Port As Integer = CType(Free.LocalEndpoint, Net.IPEndPoint).Port
        Free.Stop()
        Dim Finder As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "bin", "IODDfinder.exe"))
        ' The folder goes in quotes because the temp path may hold spaces. Output is redirected so
        ' that its first line can be awaited.
        Using Service As Process = Process.Start(New ProcessStartInfo(Finder, """" & Folder & """ " & Port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Try
                Service.StandardOutput.ReadLine()     ' it answers once it has said where
                clsIOLWebDatabase.ServiceAddress = "http://127.0.0.1:" & Port & "/api/"
                Dim Found() As clsIOLWebDatabase.clsWEBDevice = Nothing
                ' GetDevices returns the number of devices found for vendor 1000, device 4097, and
                ' fills Found.
                Assert.Equal(1, New clsIOLWebDatabase().GetDevices(1000, 4097, "", Found))
                Assert.Equal("V1.0", Found(0).versionString)
                Dim Archive As String = IO.Path.Combine(Folder, "Temp.zip")
                Assert.Equal(1, New clsIOLWebDatabase().LoadIODDArchive(1000, 4097, False, False, Archive))
                Using Zip = IO.Compression.ZipFile.OpenRead(Archive)
                    ' Entry names are sorted so the test does not depend on their order in the
                    ' zip.
                    Assert.Equal({"Simtek-TS100-20240101-IODD1.1.xml", "Simtek-TS100-pic.png"}, Zip.Entries.Select(Function(e) e.Name).OrderBy(Function(n) n).ToArray)
                End Using
                ' An unknown device id gives 0 archives.
                Assert.Equal(0, New clsIOLWebDatabase().LoadIODDArchive(1000, 5, False, False, Archive))
            Finally
                ' Kill in Finally ends the service even when an assertion throws.
                Service.Kill()
            End Try
        End Using
    End Sub
End Class
