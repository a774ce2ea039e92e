Option Strict Off
Option Explicit On

Imports System.Net
Imports System.IO
''' <summary>
''' Queries the online IODD database over HTTP and parses its JSON reply by plain string search,
''' without a JSON parser.
''' </summary>
Public Class clsIOLWebDatabase
    ''' <summary>
    ''' The service's address: appSettings "IODDfinder" of the program's config, else its own address.
    ''' </summary>
    Public Shared ServiceAddress As String = If(System.Configuration.ConfigurationManager.AppSettings("IODDfinder"), "https://ioddfinder.io-link.com/api/")

    Public Enum eIODDStatus
        APPROVED
        UPLOADED
        DISABLED
    End Enum

    ''' <summary>
    ''' One record of the device list. Any field whose key is missing from a record keeps the
    ''' default set here.
    ''' </summary>
    Public Class clsWEBDevice
        Public hasMoreVersions As Boolean = False
        Public deviceId As Integer = 0 ' Device ID of a device (integer). respone format: "deviceId":"integer"
        Public ioLinkRev As IOLDT_IODI.iIODI.eIOLRevision = IOLDT_IODI.iIODI.eIOLRevision.V1_1 ' Specification version number of a driver (according enumeration GSD_IODD_Revision (see chapter 8.3.8.7 - Table C.2)). respone format: "ioLinkRev": "String"
        Public versionString As String = "" ' Version number of a driver (string). respone format: "versionString": "String"
        Public ioddId As Integer = 0 ' Driver ID of a driver (integer)
        Public productId As String = "" ' Product Id of a device (string) respone format: "productId": "String"
        Public productVariantId As Integer = 0 ' Product variant ID of a device (integer) respone format: "productVariantId": "integer"
        Public productName As String = "" ' Product Name of a device (string) respone format: "productName": "String"
        Public vendorName As String = "" ' Vendor name of a device (string) respone format: "vendorName": "String"
        Public uploadDate As Date = Nothing ' Device uploadDate of a device (Date)
        Public vendorId As Integer = 0 ' VendorId of a driver (integer) respone format:  "vendorId": "integer"
        Public ioddStatus As eIODDStatus = eIODDStatus.APPROVED  ' Driver status (enumeration): APPROVED, DISABLED, UPLOADED (states in database, not show in IODDfinder; must be approved by admin for use in IOL-COnfig tool) response format: "ioddStatus": "String"
    End Class

    ''' <summary>
    ''' Returns -1 if the device search request fails and 0 if nothing is found; otherwise it writes
    ''' the archive to ArchivePath and returns the device count.
    ''' </summary>
    Public Function LoadIODDArchive(ByVal VID As Integer, ByVal DID As Integer, ByVal RID10 As Boolean, ByVal RID11 As Boolean, ByVal ArchivePath As String) As Integer
        Dim Devices() As clsWEBDevice = New clsWEBDevice() {}
        Dim r As Integer = GetDevices(VID, DID, SearchIOLRev(RID10, RID11), Devices)
        If r > 0 Then
            Dim IOL10 As Boolean = False, IOL11 As Boolean = False
            For Each dev As clsWEBDevice In Devices
                If dev.ioLinkRev = IOLDT_IODI.iIODI.eIOLRevision.V1_1 Then IOL11 = True
                If dev.ioLinkRev = IOLDT_IODI.iIODI.eIOLRevision.V1_0 Then IOL10 = True
            Next
            ' When both revisions are listed, only the 1.1 archive is requested.
            If IOL11 And IOL10 Then IOL10 = False

            'Start Download File
            If IOL11 Or IOL10 Then
                Dim DownloadAdress As String = ServiceAddress & "ioddarchive?vendorId=" & VID.ToString
                DownloadAdress &= "&deviceId=" & DID.ToString
                DownloadAdress &= SearchIOLRev(IOL10, IOL11)
                Dim wReq As System.Net.HttpWebRequest = HttpWebRequest.Create(DownloadAdress)
                ' Get the response instance.
                wReq.Credentials = CredentialCache.DefaultCredentials
                Dim authtoken As String = "YOUR_API_KEY"
                wReq.Headers.Add("X-API-KEY", authtoken)
                Dim wResp As WebResponse = wReq.GetResponse()
                ' Get the response stream.
                Using WebResponseStream As Stream = wResp.GetResponseStream()

                    ' Write the byte stream from the web response into a file (e.g., "RemoteFile.zip").
                    Using FileOutputStream As FileStream = New FileStream(ArchivePath, _
                        FileMode.Create, FileAccess.Write)
                        ' The FileStream above uses FileMode.Create, so an existing file at
                        ' ArchivePath is overwritten.
                        Dim byteBuffer(2047) As Byte ' 2Kb buffer
                        Dim intCount As Integer

                        Do
                            ' Read returns 0 only at end of stream, so the last pass writes zero
                            ' bytes and then ends the loop.
                            intCount = WebResponseStream.Read(byteBuffer, 0, byteBuffer.Length)
                            FileOutputStream.Write(byteBuffer, 0, intCount)

                        Loop While intCount <> 0
                        WebResponseStream.Close()
                        FileOutputStream.Flush()
                        FileOutputStream.Close()
                    End Using
                    WebResponseStream.Close()
                End Using
                wResp.Close()
            Else : Return 0
            End If
            'end of download
        End If
        Return r
    End Function

    Private Function SearchIOLRev(ByVal RID10 As Boolean, ByVal RID11 As Boolean) As String
        ' Both flags set, or neither, means no revision filter, so every revision is searched.
        If RID10 And RID11 Then
            Return ""
        ElseIf RID10 Then
            Return "&ioLinkRev=1.0"
        ElseIf RID11 Then
            Return "&ioLinkRev=1.1"
        Else : Return ""
        End If
    End Function

    ''' <summary>
    ''' Searchs on web server with REST-Client Software over the given VendorId (VID) and DeviceID (DID) all available devices. Make VID=0 to find all vendors and all devices.
    ''' </summary>
    ''' <param name="VID">Integer, VendorId of a device (integer). If =0,then the result list contains devices with all VendorId.</param>
    ''' <param name="DID">Integer, Device ID of a device (integer). DID can also be a wildcard to find all devices from the same manufacturer (VID only!). In this case set DID=0. If =0 and VID is also =0 than all devices are searched without any condition.</param>
    ''' <param name="dev">an dynamic array of the class clsWEBDevice.</param>
    ''' <returns>Integer, number of searched devices (number of devices in the array)</returns>
    Public Function GetDevices(ByVal VID As Integer, ByVal DID As Integer, ByVal sRID As String, ByRef dev() As clsWEBDevice) As Integer
        ' Reset first so that callers get an empty array when -1 is returned.
        dev = New clsWEBDevice() {}
        ' Only the first page of up to 5000 records is requested. vendorId is always sent, and
        ' deviceId is added only for DID > 0.
        Dim WEBrequest As String = ServiceAddress & "drivers?size=5000&page=0&vendorId=" & VID.ToString
        If DID > 0 Then WEBrequest &= "&deviceId=" & DID.ToString
        WEBrequest &= sRID
        Dim REST_Request As System.Net.WebRequest = HttpWebRequest.Create(WEBrequest)
        REST_Request.Credentials = CredentialCache.DefaultCredentials

        Dim RestStatus As System.Net.HttpStatusCode
        Dim RestResponse As WebResponse
        Dim RestResponseString As String

        Dim authtoken As String = "YOUR_API_KEY"
        REST_Request.Headers.Add("X-API-KEY", authtoken)

        Try
            RestResponse = REST_Request.GetResponse()
        Catch ex As Exception 'error message if internet is not connected!
            Return -1
        End Try

        RestStatus = CType(RestResponse, HttpWebResponse).StatusCode
        If RestStatus = System.Net.HttpStatusCode.OK Then
            Dim RestStream As Stream = RestResponse.GetResponseStream()
            Dim RestSR As StreamReader = New StreamReader(RestStream)
            RestResponseString = RestSR.ReadToEnd
            RestSR.Close()
        Else : Return -1
        End If
        RestResponse.Close()

        dev = GetDeviceList(RestResponseString)

        Return dev.Length
    End Function

    Private Function GetDeviceList(ByVal WEBresponse As String) As clsWEBDevice()
        Dim r() As clsWEBDevice = New clsWEBDevice() {}
        ' InStr is 1-based, and the +1 steps past the "[".
        Dim p1 As Integer = InStr(WEBresponse, "[") + 1
        ' The record array must open at the 12th character of the reply. Any other layout returns
        ' Nothing.
        If p1 <> 13 Then Return Nothing
        WEBresponse = Mid(WEBresponse, p1)
        Do
            If WEBresponse(0) = "," Or WEBresponse(0) = "]" Then Exit Do
            ' A record is cut at its first "}", so a record must not contain a nested object.
            p1 = InStr(WEBresponse, "}")
            Dim line As String = Mid(WEBresponse, 1, p1)
            ' The +2 skips the "}" and the comma that follows it.
            WEBresponse = Mid(WEBresponse, p1 + 2)
            ' The array grows by one slot for each record.
            ReDim Preserve r(r.Length)
            r(r.Length - 1) = New clsWEBDevice
            Dim tmp As clsWEBDevice = r(r.Length - 1)
            Dim p2 As Integer
            p2 = InStr(line, """deviceId"":")
            ' The offset is the length of the key with its quotes and colon: """deviceId"":" is 11
            ' characters. The same rule gives 18, 9, 13, 12, 14, 19 and 16 below.
            If p2 > 0 Then tmp.deviceId = Val(Mid(line, p2 + 11))
            p2 = InStr(line, """hasMoreVersions"":")
            ' Compares the next 4 characters to "true", so any other value reads as False.
            If p2 > 0 Then tmp.hasMoreVersions = Mid(line, p2 + 18, 4) = "true"
            p2 = InStr(line, """ioddId"":")
            If p2 > 0 Then tmp.ioddId = Val(Mid(line, p2 + 9))
            p2 = InStr(line, """ioddStatus"":")
            If p2 > 0 Then
                Dim x As String = StrInQM(Mid(line, p2 + 13))
                If x = "APPROVED" Then
                    tmp.ioddStatus = eIODDStatus.APPROVED
                ElseIf x = "DISABLED" Then
                    tmp.ioddStatus = eIODDStatus.DISABLED
                ElseIf x = "UPLOADED" Then
                    tmp.ioddStatus = eIODDStatus.UPLOADED
                Else : tmp.ioddStatus = eIODDStatus.DISABLED
                End If
            End If
            p2 = InStr(line, """ioLinkRev"":")
            If p2 > 0 Then
                ' 13 is the 12-character key plus the opening quote of the value. Any value other
                ' than "1.0" becomes V1_1.
                Dim x As String = Mid(line, p2 + 13, 3)
                If x = "1.0" Then tmp.ioLinkRev = IOLDT_IODI.iIODI.eIOLRevision.V1_0 Else tmp.ioLinkRev = IOLDT_IODI.iIODI.eIOLRevision.V1_1
            End If
            p2 = InStr(line, """productId"":")
            If p2 > 0 Then tmp.productId = StrInQM(Mid(line, p2 + 12))
            p2 = InStr(line, """productName"":")
            If p2 > 0 Then tmp.productName = StrInQM(Mid(line, p2 + 14))
            p2 = InStr(line, """productVariantId"":")
            If p2 > 0 Then tmp.productVariantId = Val(Mid(line, p2 + 19))
            p2 = InStr(line, """uploadDate"":")
            If p2 > 0 Then
                Dim mSeconds As Double = Val(Mid(line, p2 + 13))
                ' Milliseconds since 1970-01-01. For example, 86400000 gives 1970-01-02 00:00.
                tmp.uploadDate = New DateTime(1970, 1, 1, 0, 0, 0).AddMilliseconds(mSeconds)
            End If
            p2 = InStr(line, """vendorId"":")
            If p2 > 0 Then tmp.vendorId = Val(Mid(line, p2 + 11))
            p2 = InStr(line, """vendorName"":")
            If p2 > 0 Then tmp.vendorName = StrInQM(Mid(line, p2 + 13))
            p2 = InStr(line, """versionString"":")
            If p2 > 0 Then tmp.versionString = StrInQM(Mid(line, p2 + 16))
            tmp = Nothing
        Loop
        Return r
    End Function

    ''' <summary>
    ''' Drops the first character, the opening quote, and returns the text up to the next quote. An
    ''' escaped quote ends the value early, and with no closing quote Mid gets a length of -1 and
    ''' throws.
    ''' </summary>
    Private Function StrInQM(ByVal str As String) As String
        Dim r As String = Mid(str, 2)
        r = Mid(r, 1, InStr(r, """") - 1)
        Return r
    End Function

End Class
