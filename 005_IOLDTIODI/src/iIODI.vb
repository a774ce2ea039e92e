'---------------------------------------------------------------------------------------------------------------
' IO-Link Device Interface: gemeinsame Typen zwischen Master, Device und Geräte-GUI
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class iIODI
    ''' <summary>
    ''' IO-Link RevisionID of the Direct Parameter page (0x10 = V1.0, 0x11 = V1.1).
    ''' </summary>
    Public Enum eIOLRevision As Byte
        unknown = 0
        RevUnknown = 0
        V10 = &H10
        V1_0 = &H10
        v101 = &H10
        V11 = &H11
        V1_1 = &H11
    End Enum
End Class
