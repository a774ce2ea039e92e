''' <summary>
''' Rewrites IODD 1.1 XML text into the 1.0.1 layout by plain string searches, without an XML
''' parser. GetIODDV10 cuts the input into its top-level sections with GetElement and writes a fixed
''' header and profile header. It passes the profile body through Convert_PB and the communication
''' profile through Convert_CP, and copies the document info and text collection unchanged. The
''' converters edit their section strings in place through strExchange and strDelete, which act on
''' the first match unless told otherwise. Each section border is found by the start text of the
''' following element, so the input must keep the section order these searches expect.
''' </summary>
Public Class clsIODDConvert
    'Diese Klasse konvertiert das Iodd 1.1 Format in der Iodd 1.01 Format
    Public Enum eError
        ok = 0
        noCompatibility = 1
        notV11 = 2
    End Enum
    ''' <summary>
    ''' Returns noCompatibility and leaves sIODD10 untouched when the communication profile lacks
    ''' compatibleWith="V1.0". Each copied section ends at its last '&gt;' plus a line feed, and
    ''' gets one leading tab here.
    ''' </summary>
    Public Function GetIODDV10(ByVal sIODD As String, ByRef sIODD10 As String) As eError
        Dim ret As String = ""
        ret = ret & "<?xml version=""1.0"" encoding=""utf-8""?>" & vbLf & "<IODevice xmlns:xsi=""http://www.w3.org/2001/XMLSchema-instance"" xmlns=""http://www.io-link.com/IODD/2009/11"" xsi:schemaLocation=""http://www.io-link.com/IODD/2009/11 IODD1.0.1.xsd"">" & vbLf
        ret = ret & vbTab & GetElement(sIODD, "<DocumentInfo", "<ProfileHeader>")
        ret = ret & vbTab & "<ProfileHeader>" & vbLf & _
                 vbTab & vbTab & "<ProfileIdentification>IO-Link Device Profile</ProfileIdentification>" & vbLf & _
                 vbTab & vbTab & "<ProfileRevision>1.00</ProfileRevision>" & vbLf & _
                 vbTab & vbTab & "<ProfileName>Device Profile for IO-Link Devices</ProfileName>" & vbLf & _
                 vbTab & vbTab & "<ProfileSource>IO-Link Consortium</ProfileSource>" & vbLf & _
                 vbTab & vbTab & "<ProfileClassID>Device</ProfileClassID>" & vbLf & _
                 vbTab & vbTab & "<ISO15745Reference>" & vbLf & _
                 vbTab & vbTab & vbTab & "<ISO15745Part>1</ISO15745Part>" & vbLf & _
                 vbTab & vbTab & vbTab & "<ISO15745Edition>1</ISO15745Edition>" & vbLf & _
                 vbTab & vbTab & vbTab & "<ProfileTechnology>IODD</ProfileTechnology>" & vbLf & _
                 vbTab & vbTab & vbTab & "</ISO15745Reference>" & vbLf & _
                 vbTab & "</ProfileHeader>" & vbLf
        Dim PB = GetElement(sIODD, "<ProfileBody>", "<CommNetworkProfile")

        ' Starts empty; Convert_PB appends the DeviceName textId to it.
        Dim TextIdToDelete() As String = {}
        Convert_PB(PB, TextIdToDelete)
        ret = ret & vbTab & PB

        Dim CP = GetElement(sIODD, "<CommNetworkProfile", "<ExternalTextCollection>")
        If Convert_CP(CP) = False Then Return eError.noCompatibility
        ret = ret & vbTab & CP

        ' An empty end marker makes GetElement take everything from the text collection to the end
        ' of the input.
        Dim ETC = GetElement(sIODD, "<ExternalTextCollection>", "")
        ret = ret & vbTab & ETC
        sIODD10 = ret
        Return eError.ok
    End Function
    ''' <summary>
    ''' The result is True only when compatibleWith="V1.0" was found and removed. The later edits
    ''' run either way, but GetIODDV10 discards the section on False.
    ''' </summary>
    Private Function Convert_CP(ByRef CP As String) As Boolean
        Dim ret As Boolean = False
        'Testen ob Compatibel V1.0
        strExchange(CP, "iolinkRevision=""V1.1""", "iolinkRevision=""V1.0""")
        ret = strDelete(CP, "compatibleWith=""V1.0""")
        'Unterschiedliche Tags
        strExchange(CP, "bitrate", "baudrate")
        ' As an attribute, the name and its quoted value are removed, but only at the first
        ' occurrence.
        strDelete(CP, "mSequenceCapability", True)

        'Physical Layer löschen
        Dim PL As String = GetElement(CP, "<Connection", "</PhysicalLayer>")
        strDelete(CP, PL)

        'Test löschen
        Dim Test As String = GetElement(CP, "<Test>", "</CommNetworkProfile>")
        strDelete(CP, Test)

        Return ret
    End Function
    ''' <summary>
    ''' Edits the profile body in place, in a fixed sequence of deletions and renames. Several steps
    ''' look for a closing tag or the next sibling, so the order matters when parts are missing.
    ''' </summary>
    Private Sub Convert_PB(ByRef PB As String, ByRef TextIdToDelete() As String)
        Dim DeviceName = GetElement(PB, "<DeviceName", "<DeviceFamily")
        ' ReDim Preserve grows the array by one slot, which then receives the textId.
        ReDim Preserve TextIdToDelete(TextIdToDelete.Length)
        TextIdToDelete(TextIdToDelete.Length - 1) = GetAttributeValue(DeviceName, "textId")
        strDelete(PB, DeviceName)

        Dim DevieVariantCollection = GetElement(PB, "<DeviceVariantCollection>", "</DeviceIdentity>")
        Dim old = DevieVariantCollection
        ' The renames run on a copy of the variant range, which is then swapped back in, so only
        ' <Name and <Description inside that range change.
        strExchange(DevieVariantCollection, "<Name", "<ProductName", True)
        strExchange(DevieVariantCollection, "<Description", "<ProductText", True)
        strExchange(PB, old, DevieVariantCollection)

        'Features löschen
        Dim Features = GetElement(PB, "<Features", "</Features>")
        strDelete(PB, Features)
        strDelete(PB, "</Features>")

        'ErrorCollection löschen
        Dim ErrorCollection = GetElement(PB, "<ErrorCollection", "</ErrorCollection>")
        If ErrorCollection <> "" Then
            strDelete(PB, ErrorCollection)
        End If
        strDelete(PB, "</ErrorCollection>")
        'ProcessDataRefCollection löschen

        Dim ProcessDataRefCollection = GetElement(PB, "<ProcessDataRefCollection", "<MenuCollection")
        If ProcessDataRefCollection <> "" Then
            strDelete(PB, ProcessDataRefCollection)
        End If
        'Unterschiedliche TAGs in Process daten
        strExchange(PB, "V_ApplicationSpecificTag", "V_ApplicationSpecificName", True)
        strExchange(PB, "V_ProcessDataInput", "V_ProcessDataIn", True)
        strExchange(PB, "V_ProcessDataOutput", "V_ProcessDataOut", True)

        'modifiesOtherVariables & excludedFromDataStorage löschen
        While strDelete(PB, "modifiesOtherVariables", True) : End While
        While strDelete(PB, "excludedFromDataStorage", True) : End While

        'Device Operational Status Löschen
        Dim V_DeviceAccessLocks = GetElementWith(PB, "<StdVariableRef", "<StdVariableRef", "V_DeviceAccessLocks")
        If V_DeviceAccessLocks <> "" Then
            strDelete(PB, V_DeviceAccessLocks)
        End If

        Dim V_ErrorCount = GetElementWith(PB, "<StdVariableRef", "<StdVariableRef", "V_ErrorCount")
        If V_ErrorCount <> "" Then
            strDelete(PB, V_ErrorCount)
        End If

        Dim V_DeviceStatus = GetElementWith(PB, "<StdVariableRef", "<StdVariableRef", "V_DeviceStatus")
        If V_DeviceStatus <> "" Then
            strDelete(PB, V_DeviceStatus)
        End If

        Dim V_DetailedDeviceStatus = GetElementWith(PB, "<StdVariableRef", "<StdVariableRef", "V_DetailedDeviceStatus")
        If V_DetailedDeviceStatus <> "" Then
            strDelete(PB, V_DetailedDeviceStatus)
        End If

        'Event löschen
        Dim EventCollection As String
        ' If standard event refs exist, the range from the first one up to "<Event" is removed. If
        ' no "<Event" follows, the whole event collection up to the user interface goes instead.
        If InStr(PB, "<StdEventRef") > 0 Then
            'Standart Event löschen
            Dim StdEventRef = GetElement(PB, "<StdEventRef", "<Event")
            If StdEventRef <> "" Then
                strDelete(PB, StdEventRef)
            Else
                EventCollection = GetElement(PB, "<EventCollection", "<UserInterface")
                If EventCollection <> "" Then strDelete(PB, EventCollection)
            End If
        End If

        EventCollection = GetElement(PB, "<EventCollection", "<UserInterface")
        If EventCollection <> "" Then
            'Description muss Name übernehmen
            Dim EventNew, Event_txt As String
            Dim EventStart, EventStop As Integer
            ' Walks the entries one at a time. Start is the absolute position of an "<Event " and
            ' Stop_ the offset to the next one, so Mid(Start, Stop_) is one entry. The last entry
            ' ends before "</EventCollection".
            Dim Start As Integer = InStr(EventCollection, "<Event ")
            Dim Stop_ As Integer
            Dim ende As Boolean = False
            Do
                Stop_ = InStr(Mid(EventCollection, Start + 1), "<Event ")
                If Stop_ <= 0 Then
                    Stop_ = InStr(Mid(EventCollection, Start + 1), "</EventCollection")
                    ende = True
                End If
                Event_txt = Mid(EventCollection, Start, Stop_)
                If InStr(Event_txt, "Description") = 0 Then
                    'Erstelle neuen ein
                    EventStart = InStr(Event_txt, "<Name")
                    EventStop = InStr(Event_txt, "</Event")
                    EventNew = Mid(Event_txt, EventStart, EventStop - EventStart)

                    ' Only the first "Name" is replaced, e.g. <Event code="1"><Name
                    ' textId="T"/></Event> becomes <Event code="1"><Name textId="T"/><Description
                    ' textId="T"/></Event>.
                    strExchange(EventNew, "Name", "Description")
                    Dim New_Event_txt As String = Mid(Event_txt, 1, EventStop - 1) & EventNew & "</Event>"
                    strExchange(PB, Event_txt, New_Event_txt)
                End If
                ' Adding the offset moves Start onto the next "<Event ".
                Start = Start + Stop_
            Loop Until ende = True
        End If

        'VariableRefTarget Name entfernen:
        strExchange(PB, "Dec.1", "Dec", True)
        strExchange(PB, "Dec.2", "Dec", True)
        strExchange(PB, "Dec.3", "Dec", True)

        'RecordItemRef in Button umwandeln
        Dim StartRec As Integer
        Dim button As String
        Dim buttonValue_text As String
        Dim buttonValue As Integer
        Do
            ' Pos is read before the deletion, because the backward search below starts there.
            Dim Pos As Integer = InStr(PB, "<Button")
            button = GetElement(PB, "<Button", "</VariableRef", "</RecordItemRef")
            If button = "" Then Exit Do
            StartRec = InStr(button, "buttonValue=""")
            ' 13 is the length of buttonValue=" with its quote, so Mid starts at the digits. E.g.
            ' buttonValue="5" gives 5 and the text  displayFormat="Button" buttonValue="5".
            buttonValue = CInt(Val(Mid(button, StartRec + 13)))
            buttonValue_text = " displayFormat=""Button"" buttonValue=""" & buttonValue.ToString & """"

            strDelete(PB, button)

            'Zeichen vor der Pos suchen und einfügen
            For i = Pos To 0 Step -1
                If PB(i) = ">" Then
                    PB = Mid(PB, 1, i) & buttonValue_text & Mid(PB, i + 1)
                    Exit For
                End If
            Next

        Loop Until button = ""
    End Sub

    ''' <summary>
    ''' Returns the text from Begin up to just before NextElement, trimmed after its last '&gt;' and
    ''' given a line feed. E.g. "&lt;A&gt;x&lt;/A&gt;" + LF + TAB + "&lt;B&gt;" with "&lt;A&gt;" and
    ''' "&lt;B&gt;" gives "&lt;A&gt;x&lt;/A&gt;" + LF. A missing Begin or NextElement gives "". With
    ''' NextElement2, the shorter non-empty result of the two end markers wins.
    ''' </summary>
    Private Function GetElement(ByRef sIODD As String, ByVal Begin As String, ByVal NextElement As String, Optional ByVal NextElement2 As String = "") As String
        Dim Stop_ As Integer = 0
        Dim Size2 As Integer = 0
        Dim Vgl As String = ""
        Dim Start As Integer = InStr(sIODD, Begin)
        If Start > 0 Then
            If NextElement <> "" Then
                Stop_ = InStr(Mid(sIODD, Start + 1), NextElement)
            Else
                Stop_ = sIODD.Length - Start + 1
            End If
            Dim ret As String = Mid(sIODD, Start, Stop_)
            For i = ret.Length - 1 To 0 Step -1
                If ret(i) = ">" Then
                    ret = Mid(ret, 1, i + 1) & vbLf
                    Exit For
                End If
            Next
            If ret = "" And NextElement2 <> "" Then
                'Es wird über ein Kindelement gesucht
                Return GetElement(sIODD, Begin, NextElement2)
            ElseIf NextElement2 = "" Then
                Return ret
            Else
                Size2 = ret.Length
                Vgl = ret
                ret = GetElement(sIODD, Begin, NextElement2)
                If ret = "" Then Return Vgl
                If ret.Length < Vgl.Length Then
                    Return ret
                Else
                    Return Vgl
                End If

            End If
        End If
        Return ""
    End Function
    ''' <summary>
    ''' Tries the slices between consecutive Begin occurrences and returns the first one containing
    ''' WithText. A candidate needs a later NextElement; otherwise the result is "".
    ''' </summary>
    Private Function GetElementWith(ByRef sIODD As String, ByVal Begin As String, ByVal NextElement As String, ByVal WithText As String) As String
        Dim Stop_ As Integer = 0

        Dim Start As Integer = InStr(sIODD, Begin)
        If Start > 0 Then
            Do
                Stop_ = InStr(Mid(sIODD, Start + 1), NextElement)
                If Stop_ = 0 Then Return ""
                Dim ret As String = Mid(sIODD, Start, Stop_ - 1)
                For i = ret.Length - 1 To 0 Step -1
                    If ret(i) = ">" Then
                        ret = Mid(ret, 1, i + 1) & vbLf
                        Exit For
                    End If
                Next
                If InStr(ret, WithText) > 0 Then
                    Return ret
                End If

                Start = Start + Stop_
            Loop
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Skips the name plus =" and reads up to the next quote, so textId="TN_A" gives TN_A. Only the
    ''' first occurrence of the name counts.
    ''' </summary>
    Private Function GetAttributeValue(ByRef xml As String, ByVal Attribute As String) As String
        Dim Start As Integer = InStr(xml, Attribute)
        If Start > 0 Then
            Dim Postxt As String = Mid(xml, Start + Attribute.Length + 2)
            Dim Stop_ As Integer = InStr(Postxt, """")
            Postxt = Mid(Postxt, 1, Stop_ - 1)
            Return Postxt
        Else
            Return ""
        End If

    End Function
    ''' <summary>
    ''' With multiple, each pass searches again from the start, so txt_new must not contain txt_old
    ''' or the loop never ends.
    ''' </summary>
    Private Sub strExchange(ByRef sXML As String, ByVal txt_old As String, ByVal txt_new As String, Optional ByVal multiple As Boolean = False)
        Dim Start As Integer
        Dim Pre As String
        Dim post As String
        Do
            Start = InStr(sXML, txt_old)
            If Start > 0 Then
                Pre = Mid(sXML, 1, Start - 1)
                post = Mid(sXML, Start + txt_old.Length)
                sXML = Pre & txt_new & post
                If multiple = False Then Exit Do
            Else
                Exit Do
            End If
        Loop
    End Sub
    ''' <summary>
    ''' Removes the first match and reports whether one was found. As an attribute it also drops the
    ''' quoted value: in  a="12" b, deleting a leaves two spaces before b.
    ''' </summary>
    Private Function strDelete(ByRef sXML As String, ByVal txt As String, Optional ByVal isAttribute As Boolean = False) As Boolean
        Dim Pre As String
        Dim post As String
        ' Trailing line feeds and tabs added by GetElement are stripped so the text matches the
        ' document. Empty input, such as a slice that was not found, deletes nothing.
        While txt <> "" AndAlso (Mid(txt, txt.Length, 1) = vbLf Or Mid(txt, txt.Length, 1) = vbTab) : txt = Mid(txt, 1, txt.Length - 1) : End While
        If txt = "" Then Return False
        Dim Start As Integer = InStr(sXML, txt)
        If Start > 0 Then
            Pre = Mid(sXML, 1, Start - 1)
            post = Mid(sXML, Start + txt.Length)
            If isAttribute Then
                Dim Start2 As Integer = InStr(Mid(post, 3), """")
                post = Mid(post, Start2 + 3)
            End If
            sXML = Pre & post
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Keeps the name up to and including the dash before "IODD1.1": "Vendor-Dev-IODD1.1.xml"
    ''' becomes "Vendor-Dev-IODD1.0.1.xml", which Check sends to the 1.0.1 checker. Without the
    ''' marker the result is just "IODD1.0.1.xml".
    ''' </summary>
    Public Function GetIODDV10Name(ByVal IODD11Name As String) As String
        Dim ret As String = Mid(IODD11Name, 1, InStr(IODD11Name, "-IODD1.1"))
        ret = ret & "IODD1.0.1.xml"
        Return ret
    End Function
End Class
