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

    ''' <summary>
    ''' Connection state of the device on its port, as a device GUI sees it.
    ''' </summary>
    Public Enum eCommState
        NotConnected = 0
        ConnectedCorrect = 1
        ConnectedIncorrect = 2
        ConnectedWrongDevice = 3
    End Enum

    ''' <summary>
    ''' What a device GUI needs to know of its port: connection, process data access (as
    ''' Device_Interface.ePDAccess), user role (as Device_Interface.eUserRole) and languages.
    ''' </summary>
    Public Class clsPortState
        Public CommState As eCommState = eCommState.NotConnected
        Public PDAccess As Integer = 0
        Public UserRole As Integer = 0
        Public Language As String = ""
        Public IODDLanguage As String = ""
    End Class

    ''' <summary>
    ''' A device event as the event log shows it: Type E/W/N, Mode a/d/s, Code "0xhhhh".
    ''' </summary>
    Public Class clsEvent
        Public appeared As DateTime
        Public Code As String = ""
        Public Type As String = ""
        Public Mode As String = ""
        Public PDValid As Boolean = False
        Public Name As String = ""
        Public Description As String = ""
    End Class
End Class
