' Records a tool's registration under HKLM\Software\PROFIBUS International\TCI and removes it
' again. A caller fills GUID, PID, EXE and the two device lists, then calls SetRegistry.
' SetRegistry creates any missing key one level at a time and writes the PID and path values under
' Tools\<GUID>. It also adds an empty <GUID> marker key under each listed device. ResetRegistry
' uses the same GUID to delete those keys bottom-up, pruning any parent folder left without
' subkeys.
Option Explicit On
Option Strict On


#Region " Imports "

Imports Microsoft
Imports Microsoft.Win32

#End Region

Public Class clsRegistry

#Region " private Variables "

    'GUID of Tool (same as Folder name in registry)
    Private vGUID As String = ""
    'RegValue "PID-File": Process ID of Tool (Tool Start and Tool Stop functions will be assigned to this)
    Private vPID As String = ""
    'RegValue "AppPath": Path of the Tool executable file
    Private vEXE As String = ""

    'RegFolder "DP-Devices": List of supported DP-Devices
    Private vDP_Devices As String() = Nothing
    'RegFolder "PN-Devices": List of supported PN-Devices
    Private vPN_Devices As String() = Nothing

#End Region

#Region " public Properties "

    Public Property GUID() As String
        Get
            GUID = vGUID
        End Get
        Set(ByVal Value As String)
            vGUID = Value
        End Set
    End Property

    Public Property PID() As String
        Get
            PID = vPID
        End Get
        Set(ByVal Value As String)
            vPID = Value
        End Set
    End Property

    Public Property EXE() As String
        Get
            EXE = vEXE
        End Get
        Set(ByVal Value As String)
            vEXE = Value
        End Set
    End Property

    ''' <summary>
    ''' Stores and returns the array reference as given; Nothing makes SetRegistry skip the
    ''' DP-Devices folder entirely.
    ''' </summary>
    Public Property DP_Devices() As String()
        Get
            DP_Devices = vDP_Devices
        End Get
        Set(ByVal Value As String())
            vDP_Devices = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing makes SetRegistry skip the PN-Devices folder entirely.
    ''' </summary>
    Public Property PN_Devices() As String()
        Get
            PN_Devices = vPN_Devices
        End Get
        Set(ByVal Value As String())
            vPN_Devices = Value
        End Set
    End Property

#End Region

#Region " Functions "

    '################################################################
    'called by Shell at CreatePA to create registry entries for PCT
    Public Function SetRegistry() As Boolean
        Dim MyKey As RegistryKey = Nothing

        'save exe name and path and GUID and PID in registry
        Try
            ' OpenSubKey returns Nothing for a missing key rather than throwing, so only an
            ' exception here, such as denied write access, yields False; the later opens and
            ' writes sit outside this Try.
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International", True)
        Catch ex As Exception
            Return False
        End Try

        ' Each missing level is created through its writable parent, then MyKey is closed
        ' whichever branch ran, since it holds either the found key or the parent.
        If IsNothing(MyKey) Then
            MyKey = Registry.LocalMachine.OpenSubKey("Software", True)
            MyKey.CreateSubKey("PROFIBUS International").Close()
        End If
        MyKey.Close()

        MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI", True)
        If IsNothing(MyKey) Then
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International", True)
            MyKey.CreateSubKey("TCI").Close()
        End If
        MyKey.Close()

        MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools", True)
        If IsNothing(MyKey) Then
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI", True)
            MyKey.CreateSubKey("Tools").Close()
        End If
        MyKey.Close()

        MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools\" & Me.vGUID, True)

        ' After creating the GUID key, its parent Tools is closed and the new key reopened, so the
        ' values below land in the GUID key and not in Tools.
        If IsNothing(MyKey) Then
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools", True)
            MyKey.CreateSubKey(Me.vGUID).Close()
            MyKey.Close()
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools\" & Me.vGUID, True)
        End If

        ' SetValue overwrites values left by an earlier registration with the same GUID.
        MyKey.SetValue("PID-File", Me.vPID)
        MyKey.SetValue("AppPath", Me.vEXE)
        MyKey.Close()

        ' Runs after the tool key exists, so one call leaves both the Tools entry and the device
        ' markers in place.
        WriteDevicesToRegistry("DP-Devices", Me.vDP_Devices)
        WriteDevicesToRegistry("PN-Devices", Me.vPN_Devices)

        Return True
    End Function

    ''' <summary>
    ''' Builds TCI\&lt;DevType&gt;\&lt;device&gt;\&lt;GUID&gt; as empty keys; for example, GUID G
    ''' with DevList {"A","B"} yields TCI\DP-Devices\A\G and TCI\DP-Devices\B\G. DevList is only
    ''' read.
    ''' </summary>
    Private Sub WriteDevicesToRegistry(ByVal DevType As String, ByRef DevList As String())
        Dim MyKey As RegistryKey

        If Not IsNothing(DevList) Then

            'save supported devices in registry
            MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & DevType, True)
            If IsNothing(MyKey) Then
                MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI", True)
                MyKey.CreateSubKey(DevType).Close()
            End If
            MyKey.Close()

            If Not IsNothing(DevList) Then
                ' A repeated device name finds its keys already present on the second pass, so
                ' nothing changes.
                For i As Integer = 0 To DevList.Length - 1
                    MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & _
                        DevType & "\" & DevList(i), True)
                    If IsNothing(MyKey) Then
                        MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & _
                            DevType, True)
                        MyKey.CreateSubKey(DevList(i)).Close()
                    End If
                    MyKey.Close()

                    ' Depends on vGUID being set before SetRegistry, since the same value names
                    ' the marker key.
                    MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & _
                        DevType & "\" & DevList(i) & "\" & vGUID, True)
                    If IsNothing(MyKey) Then
                        MyKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & _
                            DevType & "\" & DevList(i), True)
                        MyKey.CreateSubKey(vGUID).Close()
                    End If
                    MyKey.Close()
                Next
            End If

        End If
    End Sub

    '################################################################
    Public Function ResetRegistry() As Boolean

        ' Deletion runs bottom-up because DeleteSubKey refuses to delete a key that still has
        ' subkeys.
        Dim MyKey_SW As RegistryKey = Registry.LocalMachine.OpenSubKey("Software", True)
        Dim MyKey_PI As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International", True)
        Dim MyKey_TCI As RegistryKey
        Dim MyKey_Tools As RegistryKey
        Dim MyKey_GUID As RegistryKey


        If Not IsNothing(MyKey_PI) Then
            MyKey_TCI = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI", True)
            If Not IsNothing(MyKey_TCI) Then
                MyKey_Tools = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools", True)
                If Not IsNothing(MyKey_Tools) Then
                    MyKey_GUID = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\Tools\" & vGUID, True)
                    If Not IsNothing(MyKey_GUID) Then
                        ' Deleted through the parent Tools key; the GUID key holds only values, so
                        ' the non-recursive delete succeeds.
                        MyKey_Tools.DeleteSubKey(vGUID)
                        MyKey_GUID.Close()
                    End If
                    ' Tools is removed only once no other tool GUID remains under it.
                    If MyKey_Tools.GetSubKeyNames.Length = 0 Then
                        MyKey_TCI.DeleteSubKey("Tools")
                    End If
                    MyKey_Tools.Close()
                End If

                ' Device markers are cleaned even when the Tools folder was already missing.
                DeleteDevicesRegistry(MyKey_TCI, "DP-Devices")
                DeleteDevicesRegistry(MyKey_TCI, "PN-Devices")

                ' TCI is removed only after Tools and both device folders have been pruned to
                ' nothing.
                If MyKey_TCI.GetSubKeyNames.Length = 0 Then
                    MyKey_PI.DeleteSubKey("TCI")
                End If
                MyKey_TCI.Close()
            End If

            ' The top folder goes last, and only when TCI was its sole remaining child.
            If MyKey_PI.GetSubKeyNames.Length = 0 Then
                MyKey_SW.DeleteSubKey("PROFIBUS International")
            End If
            MyKey_PI.Close()
        End If
        MyKey_SW.Close()

        Return True
    End Function

    '################################################################
    Private Sub DeleteDevicesRegistry( _
            ByRef MyKey_TCI As RegistryKey, _
            ByVal DevType As String _
            )

        ' Walks every device under TCI\<DevType>, removing this tool's marker and any device key
        ' left empty by it.
        Dim MyKey_DevType As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & DevType, True)

        If Not IsNothing(MyKey_DevType) Then
            Dim DevDesc As String()
            Dim DevGUIDs As String()
            Dim NewDevGUID As Boolean
            Dim MyKey_DevDesc As RegistryKey
            Dim p As Integer

            DevDesc = MyKey_DevType.GetSubKeyNames
            For i As Integer = 0 To DevDesc.Length - 1
                NewDevGUID = False

                MyKey_DevDesc = Registry.LocalMachine.OpenSubKey("Software\PROFIBUS International\TCI\" & DevType & "\" & DevDesc(i), True)

                ' Example: a device with children {G} loses G and is then deleted itself. With {G,
                ' H} only G is removed and the device stays. With no children at all, the device
                ' is deleted as stale.
                DevGUIDs = MyKey_DevDesc.GetSubKeyNames
                If DevGUIDs.Length > 0 Then
                    For p = 0 To DevGUIDs.Length - 1
                        If DevGUIDs(p) = vGUID Then
                            MyKey_DevDesc.DeleteSubKey(DevGUIDs(p))
                            ' Length counts children before the delete, so 1 means G was the only
                            ' child.
                            If DevGUIDs.Length = 1 Then
                                NewDevGUID = True
                            End If
                        End If
                    Next p
                Else
                    NewDevGUID = True
                End If

                MyKey_DevDesc.Close()

                ' Deleting the device is safe only because NewDevGUID is set solely when it has no
                ' children left.
                If NewDevGUID Then
                    MyKey_DevType.DeleteSubKey(DevDesc(i))
                End If
            Next i

            ' The DevType folder is removed through the TCI key passed in once all its device keys
            ' are gone.
            If MyKey_DevType.GetSubKeyNames.Length = 0 Then
                MyKey_TCI.DeleteSubKey(DevType)
            End If

            MyKey_DevType.Close()
        End If
    End Sub

#End Region

End Class
