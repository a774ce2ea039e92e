''' <summary>
''' Loads an optional add-in when constructed. The constructor looks only at the top level of the
''' application folder for files matching IOLDT_CU*.dll and loads the first entry of that list. It
''' puts an instance of the first type whose full name contains cls_1 into AddIn, then compares a
''' string from its C1 with a fixed text and throws on a mismatch. Every failure is caught and ends
''' the constructor silently, so AddIn stays Nothing when there is no such file or no matching type.
''' </summary>
Public Class clsCustom
    Public AddIn As cls1
    Public Sub New()
        Dim ddls = My.Computer.FileSystem.GetFiles(My.Application.Info.DirectoryPath, FileIO.SearchOption.SearchTopLevelOnly, New String() {"IOLDT_CU*.dll"})
        If ddls.Count = 0 Then
            Exit Sub
        End If
        Dim ass As Reflection.Assembly
        Try
            ass = Reflection.Assembly.LoadFrom(ddls(0))
            Dim tt As Type() = {}
            Try
                tt = ass.GetTypes()
                Dim o As Object = Nothing
                For Each t In tt
                    If InStr(t.FullName, "cls_1") > 0 Then
                        Try
                            AddIn = ass.CreateInstance(t.FullName)
                            If AddIn.C1(2661) <> "Copyright (c) 2013 Northwind Devices Ltd" Then Throw New ArgumentException("Custom DLL corrupted")
                            Exit Sub
                        Catch
                            Exit Sub
                        End Try
                    End If
                Next
                Exit Sub
            Catch
                Exit Sub
            End Try
        Catch
        End Try
    End Sub
End Class
