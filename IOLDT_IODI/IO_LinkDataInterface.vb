'---------------------------------------------------------------------------------------------------------------
' Datenschnittstelle eines IO-Link-Geräts für eine Geräte-GUI (Plug-in)
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class IO_LinkDataInterface
    ''' <summary>
    ''' Inspection level of a port (low four bits of the port's InspectionLevel).
    ''' </summary>
    Public Enum eIL_Inspection
        NoCheck = 0
        VendorID__DeviceID = 1
        VendorID__DeviceID__SerialNumber = 2
    End Enum
End Class
