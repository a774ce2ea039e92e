''' <summary>
''' Abstract base that an add-in class derives from: it declares ten members a derived class must
''' override, plus the types those members exchange. eMD names two values with fixed numbers, sC7
''' bundles the EnableLogin switch with three strings and an Integer, and clsSupportedMaster holds a
''' VendorID and a DeviceID that start empty. The Custom constants are distinct powers of two, so
''' several can be combined in one Long with Or and each tested with And.
''' </summary>
Public MustInherit Class cls1
    Public Enum eMD
        Master = 4711
        Device = 815
    End Enum

    Public Structure sC7
        Public EnableLogin As Boolean
        Public PW_Op As String
        Public PW_Ma As String
        Public PW_Sp As String
        Public PW_Time As Integer
    End Structure

    Public MustOverride Function C1(ByVal Check As Long) As String
    Public MustOverride Function C2() As String
    Public MustOverride Function C21() As String
    Public MustOverride Function C3() As String
    Public MustOverride Sub C4(ByVal opc As Integer)
    Public MustOverride Function C5() As String
    Public MustOverride Function C6(ByVal MD As eMD) As String()
    Public MustOverride Function C7() As sC7
    Public MustOverride Function C8() As Long
    Public MustOverride Function C9() As List(Of clsSupportedMaster)

    ' Bits in C8
    Public Const CustomFeatureWireless As Long = &H1
    Public Const CustomFunctionBlock As Long = &H2
    Public Const CustomTechnologyInterfaces As Long = &H4
    Public Const CustomFeatureSafety As Long = &H8
    Public Const CustomV5 As Long = &H10
    Public Const CustomIODDEditor As Long = &H20
    Public Const CustomFeatureMasterImport As Long = &H40

    ' Entry of C9: a master that the add-in admits ("" = any)
    Public Class clsSupportedMaster
        Public VendorID As String = ""
        Public DeviceID As String = ""
    End Class
End Class
