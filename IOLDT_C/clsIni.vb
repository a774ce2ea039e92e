'---------------------------------------------------------------------------------------------------------------
' Ini-Datei des Programms (XML, im Benutzer-Datenpfad): zuletzt benutzte Import-Pfade und der Zustand des Katalogs
'
' <IOLINK_Device_Tool_Ini><LastPathIODDImport path=""/>...<LastPathIOLMImport path=""/><CatalogUIInfo .../></IOLINK_Device_Tool_Ini>
'---------------------------------------------------------------------------------------------------------------
Public Class clsIni
    Public Const FileName As String = "IO-Link Device Tool.ini"

    ''' <summary>Last IODD import folders, newest first (at most 10).</summary>
    Public LastPathIODDImport(-1) As String
    Public LastPathIOLMImport As String = ""
    ''' <summary>The ini file's text as read; the catalog reads its CatalogUIInfo element from it.</summary>
    Public XML As String = ""
    ''' <summary>Writes the CatalogUIInfo element (the catalog hands it in).</summary>
    Public CatalogUIInfoWriter As Action(Of System.Xml.XmlTextWriter) = Nothing
    Private ReadOnly vFile As String

    Public Sub New(ByVal File As String)
        vFile = File
        If Not My.Computer.FileSystem.FileExists(File) Then Return
        XML = My.Computer.FileSystem.ReadAllText(File)
        Dim Path As String = "IOLINK_Device_Tool_Ini\LastPathIODDImport"
        For i As Integer = 0 To xLib.XmlGetNumberOfElements(XML, Path) - 1
            ReDim Preserve LastPathIODDImport(i)
            LastPathIODDImport(i) = xLib.XmlGetValue(XML, Path & "(" & i & ")", "path")
        Next
        LastPathIOLMImport = xLib.XmlGetValue(XML, "IOLINK_Device_Tool_Ini\LastPathIOLMImport", "path")
    End Sub

    Public Sub Write_Ini()
        Dim W As New System.Xml.XmlTextWriter(vFile, New Text.UTF8Encoding(False))
        With W
            .Formatting = System.Xml.Formatting.Indented
            .WriteStartDocument()
            .WriteStartElement("IOLINK_Device_Tool_Ini")
            For Each p In LastPathIODDImport
                .WriteStartElement("LastPathIODDImport")
                .WriteAttributeString("path", p)
                .WriteEndElement()
            Next
            .WriteStartElement("LastPathIOLMImport")
            .WriteAttributeString("path", If(LastPathIOLMImport, ""))
            .WriteEndElement()
            If Not IsNothing(CatalogUIInfoWriter) Then CatalogUIInfoWriter(W)
            .WriteEndElement()
            .Close()
        End With
        XML = My.Computer.FileSystem.ReadAllText(vFile)
    End Sub
End Class
