'---------------------------------------------------------------------------------------------------------------
' Stand-in for the IODD web service that clsIOLWebDatabase asks (stubs/IODDfinder): a small HTTP server on
' 127.0.0.1 that serves the IODD files (*.xml) of a folder and the images they name.
'   IODDfinder.exe <folder> [port, 8099]     ->  http://127.0.0.1:<port>/api/
'   GET drivers?vendorId=V[&deviceId=D][&ioLinkRev=1.0|1.1]      the matching IODDs as JSON: {"content":[{...}],...}
'   GET ioddarchive?vendorId=V&deviceId=D[&ioLinkRev=1.0|1.1]    a zip of the matching IODDs and their images
' Each record is taken from its IODD file: vendorId, vendorName, deviceId, productId and productName of the
' first variant, ioLinkRev, versionString.
'---------------------------------------------------------------------------------------------------------------
Imports System.Net
Imports System.Xml.Linq

''' <summary>
''' Loads every *.xml of the folder once at start, keeping those that have a DeviceIdentity element,
''' then answers requests one at a time in an endless loop on a single HttpListener. Each request
''' filters the loaded records by its query, where a missing or zero vendorId or deviceId and an
''' empty ioLinkRev match every record. The part after "/api/" picks the answer: "drivers" builds
''' the JSON by concatenation, with Json escaping only backslash and quote; "ioddarchive" zips each
''' match with every non-xml file of the folder whose name occurs in its text; any other path gets
''' 404 with an empty body.
''' </summary>
Module modIODDfinder
    Private Class clsIODDFile
        Public File As String
        Public VendorID As Integer
        Public DeviceID As Integer
        Public VendorName As String
        Public ProductID As String
        Public ProductName As String
        Public IOLinkRev As String
        Public Version As String
    End Class

    Private Function Read(ByVal File As String) As clsIODDFile
        Dim Root As XElement = XDocument.Load(File).Root
        Dim E = Function(Name As String) Root.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = Name)
        Dim Identity As XElement = E("DeviceIdentity")
        If IsNothing(Identity) Then Return Nothing
        Dim FirstVariant As XElement = Identity.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "DeviceVariant")
        Dim NameId As String = If(E("DeviceName")?.Attribute("textId")?.Value, "")
        Dim NameText As XElement = Root.Descendants().FirstOrDefault(Function(x) x.Name.LocalName = "Text" AndAlso x.Attribute("id")?.Value = NameId)
        Return New clsIODDFile With {.File = File, .VendorID = CInt(Identity.Attribute("vendorId").Value), .DeviceID = CInt(Identity.Attribute("deviceId").Value),
            .VendorName = Identity.Attribute("vendorName")?.Value, .ProductID = If(FirstVariant?.Attribute("productId")?.Value, ""),
            .ProductName = If(NameText?.Attribute("value")?.Value, ""), .Version = If(E("DocumentInfo")?.Attribute("version")?.Value, ""),
            .IOLinkRev = If(E("CommNetworkProfile")?.Attribute("iolinkRevision")?.Value, "V1.0").TrimStart("V"c)}
    End Function

    Private Function Json(ByVal s As String) As String
        Return """" & s.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

    Sub Main(ByVal Args() As String)
        Dim Folder As String = Args(0)
        Dim Port As String = If(Args.Length > 1, Args(1), "8099")
        Dim IODDs As List(Of clsIODDFile) = IO.Directory.GetFiles(Folder, "*.xml").Select(AddressOf Read).Where(Function(x) Not IsNothing(x)).ToList
        Dim Listener As New HttpListener
        Listener.Prefixes.Add("http://127.0.0.1:" & Port & "/api/")
        Listener.Start()
        Console.WriteLine("IODDfinder stand-in: " & IODDs.Count & " IODDs of " & Folder & " at http://127.0.0.1:" & Port & "/api/")
        While True
            Dim C As HttpListenerContext = Listener.GetContext()
            Dim Q = C.Request.QueryString
            Dim Found = IODDs.Where(Function(x) (Val(Q("vendorId")) = 0 Or x.VendorID = Val(Q("vendorId"))) And (Val(Q("deviceId")) = 0 Or x.DeviceID = Val(Q("deviceId"))) And
                                        (Q("ioLinkRev") = "" Or x.IOLinkRev = Q("ioLinkRev"))).ToList
            Dim Body() As Byte
            Select Case C.Request.Url.AbsolutePath.Substring(5)
                Case "drivers"
                    Dim Records = Found.Select(Function(x, i) "{""deviceId"":" & x.DeviceID & ",""hasMoreVersions"":false,""ioddId"":" & (IODDs.IndexOf(x) + 1) &
                        ",""ioddStatus"":""APPROVED"",""ioLinkRev"":" & Json(x.IOLinkRev) & ",""productId"":" & Json(x.ProductID) & ",""productName"":" & Json(x.ProductName) &
                        ",""productVariantId"":1,""uploadDate"":" & CLng((IO.File.GetLastWriteTimeUtc(x.File) - New Date(1970, 1, 1)).TotalMilliseconds) &
                        ",""vendorId"":" & x.VendorID & ",""vendorName"":" & Json(x.VendorName) & ",""versionString"":" & Json(x.Version) & "}")
                    Body = Text.Encoding.UTF8.GetBytes("{""content"":[" & String.Join(",", Records) & "],""number"":0,""totalElements"":" & Found.Count & "}")
                    C.Response.ContentType = "application/json"
                Case "ioddarchive"
                    Using Zip As New IO.MemoryStream
                        Using Archive As New IO.Compression.ZipArchive(Zip, IO.Compression.ZipArchiveMode.Create, True)
                            For Each x In Found
                                Dim IODD As String = IO.File.ReadAllText(x.File)
                                For Each f In IO.Directory.GetFiles(Folder).Where(Function(g) g = x.File OrElse (Not g.EndsWith(".xml") AndAlso IODD.Contains(IO.Path.GetFileName(g))))
                                    IO.Compression.ZipFileExtensions.CreateEntryFromFile(Archive, f, IO.Path.GetFileName(f))
                                Next
                            Next
                        End Using
                        Body = Zip.ToArray
                    End Using
                    C.Response.ContentType = "application/zip"
                Case Else
                    C.Response.StatusCode = 404
                    Body = {}
            End Select
            C.Response.OutputStream.Write(Body, 0, Body.Length)
            C.Response.Close()
        End While
    End Sub
End Module
