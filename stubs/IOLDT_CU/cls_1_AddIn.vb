'---------------------------------------------------------------------------------------------------------------
' Stand-in for the customer add-in (IOLDT_CU*.dll) that clsCustom loads from the program folder.
' It names the program, its company and product folders, switches all feature bits on and admits the
' simulated masters of stubs/IOLDT_SIM. C1 gives this stand-in's own notice.
'---------------------------------------------------------------------------------------------------------------
Imports IOLDT_C

Public Class cls_1_AddIn
    Inherits cls1

    Public Overrides Function C1(ByVal Check As Long) As String
        Return "IOLDT_CU stand-in add-in"
    End Function

    ' Title of the program
    Public Overrides Function C2() As String
        Return "IO-Link Device Tool"
    End Function

    ' Product folder below the company folder
    Public Overrides Function C21() As String
        Return "IO-Link Device Tool"
    End Function

    ' Company; its first word is the vendor prefix of the master description files
    Public Overrides Function C3() As String
        Return "Simtek Automation"
    End Function

    Public Overrides Sub C4(ByVal opc As Integer)
    End Sub

    Public Overrides Function C5() As String
        Return ""
    End Function

    Public Overrides Function C6(ByVal MD As eMD) As String()
        Return New String() {}
    End Function

    Public Overrides Function C7() As sC7
        Return New sC7 With {.EnableLogin = False}
    End Function

    Public Overrides Function C8() As Long
        Return CustomFeatureWireless Or CustomFunctionBlock Or CustomTechnologyInterfaces Or CustomFeatureSafety Or
            CustomV5 Or CustomIODDEditor Or CustomFeatureMasterImport
    End Function

    ' The simulated masters (vendor ID of stubs/IOLDT_SIM)
    Public Overrides Function C9() As List(Of clsSupportedMaster)
        Return New List(Of clsSupportedMaster) From {New clsSupportedMaster With {.VendorID = "1000"}}
    End Function
End Class
