'---------------------------------------------------------------------------------------------------------------
' Basis einer Geräte-GUI (Plug-in eines Gerätetyps), die die Geräteansicht in ihrem Reiter zeigt
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class clsUcIODI
    Inherits UserControl

    ''' <summary>
    ''' Each derived device GUI must implement all seven members below, as the base supplies no
    ''' body.
    ''' </summary>
    Public MustOverride Sub SetIODI(ByVal IODI As IO_LinkDataInterface)
    Public MustOverride Sub SetIODI_direct(ByVal IODI As IO_LinkDataInterface)
    Public MustOverride Sub Activate()
    Public MustOverride Sub Deactivate()
    Public MustOverride Sub ParameterChanged()
    ''' <summary>
    ''' One object carries connection, data access, role and languages.
    ''' </summary>
    Public MustOverride Sub PortStateChanged(ByVal PortState As iIODI.clsPortState)
    Public MustOverride Sub IOLEvent(ByVal Evt As iIODI.clsEvent)
End Class
