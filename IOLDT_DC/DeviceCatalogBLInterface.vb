'---------------------------------------------------------------------------------------------------------------
' Gerätekatalog aus Sicht der Geschäftslogik: Gerätetypen nach Katalog-Schlüssel, Standard-Events und -Fehler
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class DeviceCatalogBLInterface
    ''' <summary>
    ''' The device type of catalog key "D_n" or "D_n_v"; Nothing when there is none.
    ''' QuickScan reads only what the connectivity check needs.
    ''' </summary>
    Public MustOverride Function DeviceType(ByVal catalogKey As String, ByVal QuickScan As Boolean) As clsDeviceType
    ''' <summary>
    ''' The catalog key ("D_n") of the device type with these IDs; "" when the catalog has none.
    ''' </summary>
    Public MustOverride Function GetCatalogKey(ByVal VendorID As Integer, ByVal DeviceID As Integer) As String
    Public MustOverride ReadOnly Property StdEventCollection() As clsDeviceType.clsEvent()
    Public MustOverride ReadOnly Property StdErrorCollection() As clsDeviceType.clsErrorType()
End Class
