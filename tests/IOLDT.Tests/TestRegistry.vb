Imports IOLDT_T
Imports Microsoft.Win32
Imports Xunit

Public Class TestRegistry
    Private Const TCI As String = "Software\PROFIBUS International\TCI"

    <Fact>
    Public Sub SetAndResetKeepOtherTools()
        ' Both tools list SIMT1000.gsd, so resetting one must leave the shared DP-Devices key
        ' holding the other's GUID.
        Dim Other As New clsRegistry With {.GUID = "{other}", .PID = "o.pid", .EXE = "other.exe", .DP_Devices = {"SIMT1000.gsd"}}
        Dim Tool As New clsRegistry With {.GUID = "{ioldt-test}", .PID = "IOLDT.pid", .EXE = "/opt/IOLDT.exe", .DP_Devices = {"SIMT1000.gsd"}, .PN_Devices = {"GSDML-Simtek.xml"}}
        Assert.True(Other.SetRegistry())
        Assert.True(Tool.SetRegistry())
        Using k = Registry.LocalMachine.OpenSubKey(TCI & "\Tools\{ioldt-test}")
            Assert.Equal("/opt/IOLDT.exe", k.GetValue("AppPath"))
            Assert.Equal("IOLDT.pid", k.GetValue("PID-File"))
        End Using
        Assert.NotNull(Registry.LocalMachine.OpenSubKey(TCI & "\PN-Devices\GSDML-Simtek.xml\{ioldt-test}"))
        ' ResetRegistry removes the tool's Tools entry and its GUIDs under each device, then drops
        ' keys left empty, such as PN-Devices.
        Assert.True(Tool.ResetRegistry())
        Assert.Null(Registry.LocalMachine.OpenSubKey(TCI & "\Tools\{ioldt-test}"))
        Assert.Null(Registry.LocalMachine.OpenSubKey(TCI & "\PN-Devices"))
        Assert.NotNull(Registry.LocalMachine.OpenSubKey(TCI & "\DP-Devices\SIMT1000.gsd\{other}"))
        Assert.Null(Registry.LocalMachine.OpenSubKey(TCI & "\DP-Devices\SIMT1000.gsd\{ioldt-test}"))
        Assert.True(Other.ResetRegistry())
        ' Once the last tool is reset, the whole PROFIBUS International key is expected to be
        ' removed.
        Assert.Null(Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International"))
    End Sub
End Class
