'---------------------------------------------------------------------------------------------------------------
' Masterkatalog aus Sicht der Geschäftslogik: Mastertypen nach Hersteller-/Geräte-ID oder Katalog-Schlüssel
'---------------------------------------------------------------------------------------------------------------
Public MustInherit Class MasterCatalogBLInterface
    ''' <summary>
    ''' The master type with these IDs; Nothing when unknown.
    ''' </summary>
    Public MustOverride Function GetMasterType(ByVal VendorID As Integer, ByVal DeviceID As Integer) As clsMasterType
    ''' <summary>
    ''' The master type of catalog key "M_n" or "M_n_0"; Nothing when unknown.
    ''' </summary>
    Public MustOverride Function GetMasterType(ByVal catalogKey As String) As clsMasterType
End Class
