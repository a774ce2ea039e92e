''' <summary>
''' Reads device-description XML held in strings and answers lookups on it in several independent
''' ways. GetInternationalText picks a text by id from an s_ExternalTextCollection and falls back to
''' the block at index 0. XmlGetValue and XmlGetNumberOfElements parse a string once into a
''' clsXMLInfo, which flattens every attribute and text node into a NameValueCollection keyed by
''' backslash paths with zero-based (n) sibling indices. That parsed form is reused until a
''' different string is passed, and GetNameSpaceIODD reads root xmlns attributes through the same
''' cache. GetLineColumn and GetAttributeValue build a fresh XPathDocument on each call and bind the
''' prefix "iodd" to that namespace, while XmlFindValue streams with an XmlReader that
''' XmlGotoElement moves along the segments produced by XmlGetPath.
''' </summary>
Public Class clsXML
#Region "Declarations"
    ''' <summary>
    ''' One language block of an external text collection: its language tag, its texts and its
    ''' redefinitions. GetInternationalText reads only xmllang and Text.
    ''' </summary>
    Public Structure s_Language
        Dim xmllang As clsText.e_Language
        Dim Text() As s_Text
        Dim TextRedefine() As s_TextRedefine
    End Structure

    Public Structure s_Text
        Dim id As String
        Dim value As String
    End Structure

    ''' <summary>
    ''' Ordered list of language blocks. GetInternationalText treats index 0 as English and as the
    ''' fallback, so the English block must come first.
    ''' </summary>
    Public Structure s_ExternalTextCollection
        Dim Language() As s_Language
    End Structure

    Public Structure s_TextRedefine
        Dim id As String
        Dim value As String
    End Structure

    '-----------------------------------------------------------------------------------------------
    'Ermittelt den mehrsprachigen Text aus der ExternalTextCollection der IODD
    '-----------------------------------------------------------------------------------------------
    Public Function GetInternationalText(ByVal TextId As String, _
                                         ByVal Language As clsText.e_Language, _
                                         ByRef ETC As s_ExternalTextCollection) As String
        ' The result is found in three steps: pick a language block, search it for TextId, then
        ' search block 0, and finally return "". Example: the request is for de, block 0 is en and
        ' block 1 is de, and the id exists only in en. The first search misses and the second one
        ' returns the English value. ETC.Language must hold at least one element, because it is
        ' indexed at 0 before any check.
        Dim SL As s_Language     'SelectedLanguage
        Dim L As s_Language

        'Ermittlung der Sprace
        SL = ETC.Language(0)     'Vorbesetzung mit englisch
        ' For en the block search is skipped because block 0 is assumed to be English. A requested
        ' language that has no block also leaves SL on block 0.
        If Language <> clsText.e_Language.en Then
            For Each L In ETC.Language
                ' If two blocks carry the same language tag, the first one wins.
                If L.xmllang = Language Then
                    SL = L
                    Exit For
                End If
            Next
        End If

        'Text in der ermittelten Sprache gefunden
        For Each T In SL.Text
            ' The first entry with a matching id is returned, so later duplicates of the same id
            ' are never reached.
            If T.id = TextId Then
                Return T.value
            End If
        Next

        'Text nicht in der ermittelten Sprache gefunden-> Englisch nehmen:
        For Each T In ETC.Language(0).Text
            If T.id = TextId Then
                Return T.value
            End If
        Next

        'Nicht in Englisch gefunden:
        Return ""
    End Function
#End Region

#Region "XML-Parse"
    '-----------------------------------------------------------------------------------------------
    'Ermittelt aus einem XML-Strings einen Value
    '-----------------------------------------------------------------------------------------------
    Private X As clsXMLInfo
    ''' <summary>
    ''' Together with X this forms a single-entry cache: X is always the parsed form of vsXML. It is
    ''' rebuilt only when a string with different content arrives.
    ''' </summary>
    Private vsXML As String

    Public Function XmlGetValue(ByRef sXML As String, _
                                ByVal Path As String, _
                                ByVal ReturnAttribute As String) As String
        ' The comparison is by content, so passing an equal string again reuses the cache.
        ' Alternating between two documents forces a full reparse on each call.
        If sXML <> vsXML OrElse IsNothing(X) Then
            X = New clsXMLInfo(sXML)
            vsXML = sXML
        End If
        XmlGetValue = X.GetValue(Path, ReturnAttribute)
    End Function

    ''' <summary>
    ''' Reports the state of the last string parsed into X. XmlGetValue or XmlGetNumberOfElements
    ''' must have run first, because X starts as Nothing.
    ''' </summary>
    Public Function IsNotWellFormed() As Boolean
        IsNotWellFormed = X.IsNotWellFormed
    End Function

    ''' <summary>
    ''' Uses the same cache as XmlGetValue. The count is the highest sibling index found under Path
    ''' plus one (see clsXMLInfo.GetNumberOfElements).
    ''' </summary>
    Public Function XmlGetNumberOfElements(ByRef sXML As String, _
                                           ByVal Path As String) As Integer
        If sXML <> vsXML OrElse IsNothing(X) Then
            X = New clsXMLInfo(sXML)
            vsXML = sXML
        End If
        XmlGetNumberOfElements = X.GetNumberOfElements(Path)
    End Function

    '-----------------------------------------------------------------------------------------------
    'Ermittelt aus einem XML-Strings das Wurzelelement
    '-----------------------------------------------------------------------------------------------
    Public Function XmlGetRootElement(ByRef sXML As String) As String
        ' Returns the name of the first element node and skips the declaration, comments and
        ' whitespace before it. A parse error before that point, or a string with no element,
        ' gives "".
        Dim XMLR As System.Xml.XmlReader
        Dim SR As System.IO.TextReader
        Dim ex As Exception

        SR = New System.IO.StringReader(sXML)
        ' With XmlResolver set to Nothing, external DTDs and entities are not fetched while
        ' reading.
        XMLR = New System.Xml.XmlTextReader(SR) With {.XmlResolver = Nothing}

        Try
            Do While XMLR.Read
                Select Case XMLR.NodeType
                    Case System.Xml.XmlNodeType.Element
                        Return XMLR.Name
                End Select
            Loop

        Catch ex
            Return ""
        End Try
        Return ""
    End Function

    '-----------------------------------------------------------------------------------------------
    'Konvertiert ein Datum in einen XML-String (JJJJ-MM-TT) z.B. UT-15.12.98 -> 1998-12-15
    '-----------------------------------------------------------------------------------------------
    Public Function DateToXMLDate(ByVal D As DateTime) As String
        ' Month and day are padded by taking the last two characters of "0" plus the number: 3
        ' becomes "03" and 12 becomes "012", which is cut to "12". The year is not padded.
        Return CStr(D.Year) & "-" & Right("0" & D.Month, 2) & "-" & Right("0" & D.Day, 2)
    End Function

    '-----------------------------------------------------------------------------------------------
    'Konvertiert einen String in einen Boolean
    '-----------------------------------------------------------------------------------------------
    Public Function StrToBool(ByVal s As String, _
                              ByVal DefaultValue As Boolean) As Boolean
        ' Matches exactly "true" or "false" in any letter case. Nothing is trimmed, so " true",
        ' "1" or "yes" all return DefaultValue.
        Select Case UCase(s)
            Case "TRUE"
                Return True
            Case "FALSE"
                Return False
        End Select
        Return DefaultValue
    End Function
#End Region

#Region "Zweite XML-Suche"
    '-----------------------------------------------------------------------------------------------
    'Ermittelt den aktuellen NamespaceIODD
    '-----------------------------------------------------------------------------------------------
    Public Function GetNameSpaceIODD(ByRef XMLstr As String) As String
        ' Tries the four known root element names in this order and returns the first namespace it
        ' recognises, or "". Each attempt goes through XmlGetValue, so the string is parsed once
        ' and then served from the cache. As a side effect the cache, and with it IsNotWellFormed,
        ' now reflects XMLstr.
        GetNameSpaceIODD = GetNameSpaceIODDOfRoot("IODevice", XMLstr)
        If GetNameSpaceIODD <> "" Then Exit Function

        GetNameSpaceIODD = GetNameSpaceIODDOfRoot("ExternalTextDocument", XMLstr)
        If GetNameSpaceIODD <> "" Then Exit Function

        GetNameSpaceIODD = GetNameSpaceIODDOfRoot("IODDStandardDefinitions", XMLstr)
        If GetNameSpaceIODD <> "" Then Exit Function

        GetNameSpaceIODD = GetNameSpaceIODDOfRoot("IODDStandardUnitDefinitions", XMLstr)
        If GetNameSpaceIODD <> "" Then Exit Function

        Return ""
    End Function

    Private Function GetNameSpaceIODDOfRoot(ByVal Path As String, _
                                       ByRef XMLstr As String) As String
        Dim xmlns As String

        xmlns = XmlGetValue(XMLstr, Path, "xmlns")
        If xmlns = "http://www.io-link.com/IODD/2008/03" Then Return "http://www.io-link.com/IODD/2008/03"
        If xmlns = "http://www.io-link.com/IODD/2009/11" Then Return "http://www.io-link.com/IODD/2009/11"
        If xmlns = "http://www.io-link.com/IODD/2010/10" Then Return "http://www.io-link.com/IODD/2010/10"
        Return ""
    End Function

    '-----------------------------------------------------------------------------------------------
    'Ermittelt den Attribute-Wert eines XPath-Pfades
    '-----------------------------------------------------------------------------------------------
    Public Function GetLineColumn(ByRef XMLstr As String, _
                       ByVal XMLpath As String, _
                       ByVal WhereAttr As String, _
                       ByVal WhereAttrValue As String, _
                       ByVal FindAttr As String) As String
        ' Produces a prefix of the form "line L column C : " for messages that point into the XML.
        ' It falls back to "no line info : " when parsing or the XPath selection fails, or when no
        ' selected node has line info.
        Dim NameSpaceIODD As String = GetNameSpaceIODD(XMLstr)
        Dim RedR As System.IO.TextReader = Nothing
        Dim RedI As System.Xml.XPath.XPathDocument = Nothing
        Dim NavigateX As System.Xml.XPath.XPathNavigator
        Dim IterX As System.Xml.XPath.XPathNodeIterator

        Dim LineInfo As System.Xml.IXmlLineInfo
        Dim MngrX As System.Xml.XmlNamespaceManager
        Dim found As Boolean
        Dim s As String
        Dim l, c As Integer

        Try
            RedR = New System.IO.StringReader(XMLstr)
            ' The document is rebuilt from the string on every call. Nodes keep their line and
            ' column only if the reader supplies them, which HasLineInfo checks below.
            RedI = New System.Xml.XPath.XPathDocument(New System.Xml.XmlTextReader(RedR) With {.XmlResolver = Nothing})
        Catch ex As Exception
            Return "no line info : "
        End Try

        NavigateX = RedI.CreateNavigator()

        MngrX = New System.Xml.XmlNamespaceManager(New System.Xml.NameTable)
        ' Binding "iodd" lets XMLpath address elements in the document's default namespace, for
        ' example "//iodd:Variable". Errors raised while compiling the expression are caught just
        ' below.
        MngrX.AddNamespace("iodd", NameSpaceIODD)
        Try
            IterX = NavigateX.Select(XMLpath, MngrX)
        Catch ex As Exception
            Return "no line info : "
        End Try

        l = 0
        c = 0
        found = False
        ' The first node that has line info and passes the WhereAttr filter wins. l and c are set
        ' before the filter is applied, so when nothing matches they still hold the position of
        ' the last node that had line info, and that position is reported without adjustment.
        Do While IterX.MoveNext
            LineInfo = IterX.Current

            If LineInfo.HasLineInfo Then
                l = LineInfo.LineNumber
                c = LineInfo.LinePosition

                ' An empty WhereAttr accepts the first node that has line info. Otherwise the
                ' attribute must exist and be exactly equal to WhereAttrValue.
                If WhereAttr <> "" Then
                    If Not IsNothing(IterX.Current.SelectSingleNode("@" & WhereAttr)) Then
                        If IterX.Current.SelectSingleNode("@" & WhereAttr).Value = WhereAttrValue Then
                            found = True
                            Exit Do
                        End If
                    End If
                Else
                    found = True
                    Exit Do
                End If
            End If
        Loop

        If found Then
            If FindAttr <> "" Then
                ' The column is moved by the offset of "FindAttr=" within the node's OuterXml.
                ' Example: c is 2, OuterXml begins <Var id="x", FindAttr is "id", and InStr
                ' returns 6, so c becomes 2+6+2+1=11. If the text is not found, InStr gives 0 and
                ' only the length plus one is added.
                c = c + InStr(IterX.Current.OuterXml, FindAttr & "=") + FindAttr.Length + 1
            Else
                ' Without FindAttr, the column is moved past the first space in OuterXml, which
                ' normally follows the element name.
                c = c + InStr(IterX.Current.OuterXml, " ") + 1
            End If
        End If

        ' l stays 0 only when no selected node had line info.
        If l = 0 Then
            s = "no line info : "
        Else
            s = "line " & l & " column " & c & " : "
        End If
        Return s
    End Function

    ''' <summary>
    ''' Selects nodes the same way as GetLineColumn and returns FindAttr of the first node whose WhereAttr
    ''' equals WhereAttrValue. It returns "" when there is no match or FindAttr is empty. Parse and
    ''' XPath errors are not caught here.
    ''' </summary>
    Public Function GetAttributeValue(ByRef XMLstr As String, _
                                      ByVal XMLpath As String, _
                                      ByVal WhereAttr As String, _
                                      ByVal WhereAttrValue As String, _
                                      ByVal FindAttr As String) As String
        Dim NameSpaceIODD As String = GetNameSpaceIODD(XMLstr)
        Dim RedR As System.IO.TextReader = New System.IO.StringReader(XMLstr)
        Dim RedI As New System.Xml.XPath.XPathDocument(New System.Xml.XmlTextReader(RedR) With {.XmlResolver = Nothing})
        Dim NavigateX As System.Xml.XPath.XPathNavigator = RedI.CreateNavigator()
        Dim IterX As System.Xml.XPath.XPathNodeIterator
        Dim MngrX As New System.Xml.XmlNamespaceManager(New System.Xml.NameTable)
        Dim found As Boolean

        MngrX.AddNamespace("iodd", NameSpaceIODD)
        IterX = NavigateX.Select(XMLpath, MngrX)
        found = False
        Do While IterX.MoveNext
            If WhereAttr <> "" Then
                ' A missing WhereAttr makes ?.Value Nothing, and VB string comparison treats
                ' Nothing as "". A node lacking the attribute therefore matches when
                ' WhereAttrValue is "".
                If IterX.Current.SelectSingleNode("@" & WhereAttr)?.Value <> WhereAttrValue Then
                    Continue Do
                Else
                    found = True
                    Exit Do
                End If
            Else
                found = True
                Exit Do
            End If
        Loop

        If found And FindAttr <> "" Then
            ' A missing FindAttr on the matched node yields "" instead of Nothing.
            Return If(IterX.Current.SelectSingleNode("@" & FindAttr)?.Value, "")
        End If

        Return ""
    End Function

    '-----------------------------------------------------------------------------------------------
    'Trimmt alle eventuellen Sonderzeichen am Anfang bzw. am Ende
    '-----------------------------------------------------------------------------------------------
    Public Function XMLTrim(ByVal Value As String) As String
        ' Each pass removes spaces with Trim, then at most one Tab, CR, LF or Backspace from each
        ' end, and it repeats while a pass removed one. Example: " " & Tab & "a " & Lf becomes " a
        ' " after the first pass and "a" after the second, which changes nothing further and ends
        ' the loop.
        Dim Fertig As Boolean = True

        Do While Fertig And Value <> ""
            Fertig = False

            Value = Trim(Value)
            ' Value is checked for "" before Chars(0), because indexing an empty string throws.
            If Value = "" Then Exit Do

            Select Case Value.Chars(0)
                Case ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ControlChars.Back
                    Value = Mid(Value, 2)
                    Fertig = True
            End Select
            ' The first strip may have emptied the string, so it is checked again before Chars is
            ' indexed at the end.
            If Value = "" Then Exit Do

            Select Case Value.Chars(Value.Length - 1)
                Case ControlChars.Tab, ControlChars.Cr, ControlChars.Lf, ControlChars.Back
                    Value = Mid(Value, 1, Value.Length - 1)
                    Fertig = True
            End Select
        Loop
        Return Value
    End Function

#End Region

#Region "überflüssiger Code"
    Public Function XmlFindValue(ByRef sXML As String, _
                                 ByRef Path As String, _
                                 ByVal WhereAttribute As String, _
                                 ByVal WhereValue As String, _
                                 ByVal ReturnAttribute As String) As String
        ' Walks forward-only to the element named by Path, then checks it and the following
        ' same-named elements up to the parent's end tag. It returns ReturnAttribute of the first
        ' one whose WhereAttribute equals WhereValue. The result is "" if the path is not found,
        ' if the first element lacking WhereAttribute is reached first, or if the end is hit.
        Dim XMLR As System.Xml.XmlReader
        Dim SRD As System.IO.TextReader

        Dim p() As s_Path
        Dim AttributeName As String
        Dim AttributeValue As String
        Dim whereValueFound As Boolean
        Dim whereAttributeFound As Boolean
        Dim ReturnValue As String = ""

        'Konvertiere Path
        p = XmlGetPath(Path)

        SRD = New System.IO.StringReader(sXML)
        XMLR = New System.Xml.XmlTextReader(SRD) With {.XmlResolver = Nothing}

        'Springe zum gesuchten Element
        If XmlGotoElement(XMLR, p) Then

            'Nun nach den Attributen in dieser Ebene suchen
            Do
                whereAttributeFound = False
                whereValueFound = False
                AttributeValue = ""
                'Die Attribute auswerten
                If XMLR.AttributeCount > 0 Then
                    ' Exit Do below leaves only this attribute loop. A mismatching WhereAttribute
                    ' stops scanning this element's attributes, and the search goes on to the next
                    ' sibling.
                    Do While XMLR.MoveToNextAttribute
                        AttributeName = XMLR.Name
                        If AttributeName = WhereAttribute Then
                            whereAttributeFound = True
                            If XMLR.Value <> WhereValue Then
                                'exit for
                                Exit Do
                            Else
                                whereValueFound = True
                            End If
                            'Ist dies unser Target, dann wird dieser Pfad zurück gegeben

                        ElseIf AttributeName = ReturnAttribute Then
                            ' ReturnAttribute is kept even when it comes before WhereAttribute. It
                            ' is used only if WhereValue matches.
                            AttributeValue = XMLR.Value
                        End If
                    Loop
                End If

                'einen Knoten tiefer und schauen ob das Attribute vorkommt, welches abgefragt werden soll.

                If Not whereAttributeFound Then
                    Exit Do
                ElseIf whereValueFound Then
                    ReturnValue = AttributeValue
                    Exit Do
                End If

' Reads forward, skipping non-element nodes and elements with other names (compared
' case-insensitively). It stops at the end tag of the second-to-last path segment, so Path needs
' at least two segments here. If Read returns False at the end, the loop sees no attributes and
' exits.
Lbl_NextRead:
                If XMLR.Read Then
                    Select Case XMLR.NodeType
                        Case System.Xml.XmlNodeType.Element
                            If UCase(XMLR.Name) <> UCase(p(p.Length - 1).Element) Then
                                GoTo Lbl_NextRead
                            End If

                        Case System.Xml.XmlNodeType.EndElement
                            If UCase(XMLR.Name) = UCase(p(p.Length - 2).Element) Then
                                Exit Do
                            End If
                            GoTo Lbl_NextRead

                        Case Else
                            GoTo Lbl_NextRead
                    End Select
                End If
            Loop
        End If

        XMLR.Close()
        SRD.Close()

        Return ReturnValue
    End Function
#End Region

    '-----------------------------------------------------------------------------------------------
    'Springt zum gewünschten XML-Element
    '-----------------------------------------------------------------------------------------------
    Private Function XmlGotoElement(ByRef XMLReader As System.Xml.XmlReader, _
                                    ByVal Pathes() As s_Path) As Boolean

        ' Moves the caller's reader down one path segment at a time. XMLR2 refers to the same
        ' reader object, so every Read advances the caller's reader. It returns True with the
        ' reader on the last segment, or True after a single Read when Pathes is Nothing (an empty
        ' path). It returns False if a level ends or a read fails before a segment is found.
        Dim XMLR2 As System.Xml.XmlReader
        Dim isInElement As Boolean
        Dim savedDepth As Integer
        Dim Neusuche As Boolean

        XMLR2 = XMLReader

        'springe zum Element
        If IsNothing(Pathes) Then
            XMLR2.Read()
            Return True
        End If

        ' savedDepth holds the depth of the previous segment's element. A match at that same depth
        ' is a sibling rather than a child, so it rejects the path.
        savedDepth = -1
        For i = 0 To Pathes.Length - 1
            isInElement = False
            Neusuche = False
            Do
                Select Case Neusuche
                    Case False
                        Try
                            XMLR2.Read()
                        Catch
                            Return False
                        End Try
                    Case True
                        Try
                            ' After a non-matching element, this jumps straight to the next
                            ' sibling with the wanted name. The reader then stands on that sibling
                            ' and passes the name test below.
                            If Not XMLR2.ReadToNextSibling(Pathes(i).Element) Then
                                'Ende der nächsten Elemente erreicht
                                Return False
                            End If
                        Catch ex As Exception
                            Return False
                        End Try
                        Neusuche = False
                End Select

                Select Case XMLR2.NodeType
                    Case System.Xml.XmlNodeType.Element
                        If XMLR2.Name = Pathes(i).Element Then
                            'Element vom richtigen Level gefunden?
                            If savedDepth = XMLR2.Depth Then
                                Return False
                            End If

                            'Element mit dem richtigen Index gefunden?
                            If Pathes(i).Index > 0 Then
                                For j As Integer = 1 To Pathes(i).Index
                                    If Not XMLR2.ReadToNextSibling(Pathes(i).Element) Then
                                        'Ende des nächsten Elements erreicht
                                        Return False
                                    End If
                                Next j
                            End If

                            'Allein hiermit wird festgelegt, wo das Element steht.
                            'z.B. die booleans stehen in Elementlevel 5!
                            savedDepth = XMLR2.Depth
                            isInElement = True
                            Exit Do
                        Else
                            Neusuche = True
                        End If

                    ' An end tag before a match means the current level holds no such element.
                    Case System.Xml.XmlNodeType.EndElement
                        'Ende einer Ebene erreicht
                        Return False
                End Select
            Loop

            If Not isInElement Then
                Return False
            End If
        Next i

        XMLR2 = Nothing
        Return True
    End Function

    ''' <summary>
    ''' One segment of a path: the element name and its zero-based sibling index.
    ''' </summary>
    Private Structure s_Path
        Dim Element As String
        Dim Index As Integer
    End Structure
    '-----------------------------------------------------------------------------------------------
    'Konvertiert den XPath in Untereinträge (XMLR.Depth)
    '-----------------------------------------------------------------------------------------------
    Private Function XmlGetPath(ByVal Path As String) As s_Path()
        ' Splits on backslashes and reads an optional "(n)" from each segment. Example: "A\B(2)\C"
        ' gives {A,0},{B,2},{C,0}. An empty Path leaves p as Nothing, which XmlGotoElement handles
        ' as a single Read.
        Dim p() As s_Path 'Besteht aus Knoten in sequentieller Reihenfolge
        Dim P_ As String 'Besteht aus einem Knoten


        Do While Path <> ""
            'Knoten vorhanden im Path
            If IsNothing(p) Then
                ReDim p(0)
            Else
                ReDim Preserve p(p.Length)
            End If

            '1. Knoten lesen
            If InStr(Path, "\") > 0 Then
                'in diesem Element sind noch Unterelemente vorhanden
                P_ = Left(Path, InStr(Path, "\") - 1)
            Else
                'Hier wird das Element genau auf den gewünschten Index zugeschnitten eigeschlossen
                P_ = Path
            End If

            If InStr(P_, "(") > 0 Then
                p(p.Length - 1).Element = Left(P_, InStr(P_, "(") - 1)
                ' Val stops at the first non-numeric character, so "2)" gives 2 and "()" gives 0.
                p(p.Length - 1).Index = CInt(Val(Mid(P_, InStr(P_, "(") + 1, P_.Length)))
            Else
                p(p.Length - 1).Element = P_
                p(p.Length - 1).Index = 0
            End If

            '2. Restlichen Path ermitteln
            If InStr(Path, "\") > 0 Then
                Path = Mid(Path, InStr(Path, "\") + 1, Path.Length)
            Else
                Path = ""
            End If
        Loop
        Return p
    End Function

End Class

Friend Class clsXMLInfo
    ''' <summary>
    ''' Keys are built in document order. The constructor's backward scan relies on the most recent
    ''' entries for the current parent being at the end.
    ''' </summary>
    Private Col_IODD As New System.Collections.Specialized.NameValueCollection
    Public IsNotWellFormed As Boolean


    Public Sub New(ByRef sXML As String)
        Dim SR As System.IO.TextReader = New System.IO.StringReader(sXML)
        Dim XR As System.Xml.XmlReader = New System.Xml.XmlTextReader(SR) With {.XmlResolver = Nothing}

        Dim lastDepth As Integer = -1
        Dim lastElementPath() As String = {}
        Dim elementPath As String
        Dim elementPathCheck As String
        Dim firstElement As Boolean
        Dim i, NameIndex, ia As Integer

        IsNotWellFormed = False

        Try
            Do While XR.Read
                Select Case XR.NodeType
                    Case System.Xml.XmlNodeType.Element
                        'Neues Element aufgefunden,

                        'Array-Länge anpassen
                        ReDim Preserve lastElementPath(XR.Depth)

                        'File einlesen und speichern in NameValueCollection Col_IODD
                        'mit Part\Element(0) als Key
                        'nicht immer: '\IODevice\Header\ProductName
                        'bei Matrix '\IODevice\ProfileBody\DeviceFunction\Matrix(0)\MenuKey(1)
                        If XR.Depth <= lastElementPath.GetUpperBound(0) And XR.Depth > 0 Then
                            elementPath = ""
                            ' Joins the ancestors at depths 0 to Depth-1, keeping their indices,
                            ' into a parent prefix with a trailing backslash, for example "R\P\".
                            For i = 0 To lastElementPath.GetUpperBound(0) - 1
                                elementPath = elementPath & lastElementPath(i) & "\"
                            Next i
                            elementPathCheck = elementPath & XR.Name
                            firstElement = False

                            'Es wird ausgehend vom aktuellen Element rückwärts geprüft,
                            '  ob identische Elemente existieren.
                            For i = Col_IODD.Count - 1 To 0 Step -1
                                'Abbruchbedingungen
                                'a) weg von der akutellen Hierachiestufe
                                If InStr(Col_IODD.Keys(i), elementPath) <= 0 Then
                                    Exit For
                                End If

                                'existiert bereits auf der aktuellen Hierachiestufe ein gleiches Element
                                If XR.Name = GetElementFromPath(elementPath, Col_IODD.Keys(i)) Then
                                    ' Example: the last key is "R\P\Item(1)\@a", so the new Item
                                    ' becomes Item(2). If it was "R\P\Item\@a", the new one
                                    ' becomes Item(1).
                                    NameIndex = GetElementIndexFromPath(elementPathCheck, Col_IODD.Keys(i))
                                    lastElementPath(lastElementPath.Length - 1) = XR.Name & "(" & NameIndex & ")"
                                    firstElement = True
                                    Exit For
                                End If
                            Next i

                            If Not firstElement Then
                                lastElementPath(lastElementPath.Length - 1) = XR.Name
                            End If
                        Else
                            lastElementPath(lastElementPath.Length - 1) = XR.Name
                        End If

                        'Anzahl der Attribute ermitteln
                        If XR.AttributeCount > 0 Then
                            For ia = 0 To XR.AttributeCount - 1
                                XR.MoveToNextAttribute()
                                ' When the reader is on an element, the first MoveToNextAttribute
                                ' moves to its first attribute. Adding an existing key appends the
                                ' value, and NameValueCollection then returns all values joined by
                                ' commas.
                                Col_IODD.Add(ElementPathToString(lastElementPath, XR.Name), XR.Value)
                            Next ia
                        End If

                    Case System.Xml.XmlNodeType.Text, System.Xml.XmlNodeType.CDATA
                        ' XR.Name is "" for text nodes, so ElementPathToString builds the key
                        ' without "@" and without a trailing backslash.
                        Col_IODD.Add(ElementPathToString(lastElementPath, XR.Name), XR.Value)

                    ' Before the root, lastElementPath is empty, so declaration pseudo-attributes
                    ' are stored as "@version" and "@encoding". GetValue reaches them with an
                    ' empty Path.
                    Case System.Xml.XmlNodeType.XmlDeclaration
                        If XR.AttributeCount > 0 Then
                            For ia = 0 To XR.AttributeCount - 1
                                XR.MoveToNextAttribute()
                                Col_IODD.Add(ElementPathToString(lastElementPath, XR.Name), XR.Value)
                            Next ia
                        End If
                End Select
            Loop
        Catch ex As Exception
            ' Any reader error discards everything collected so far, so every later lookup returns
            ' Nothing and IsNotWellFormed is True.
            Col_IODD.Clear()
            IsNotWellFormed = True
        End Try

        XR.Close()
        SR.Close()
    End Sub

    Private Function GetElementFromPath(ByVal CheckPath As String, _
                                        ByVal Path As String) As String

        Dim s As String

        '-> Absolutes Element
        s = Mid(Path, CheckPath.Length + 1)
        If Mid(s, 1, 1) = "@" Then Return ""

        Dim pos As Integer
        pos = InStr(s, "(") 'absolutes Element mit (n)
        If pos > 0 Then
            s = Mid(s, 1, pos - 1)
            Return s
        End If

        pos = InStr(s, "\")     'absolutes Element ohne (n)
        If pos = 0 Then Return s 'letztes Element?
        s = Mid(s, 1, pos - 1)
        Return s
    End Function

    ''' <summary>
    ''' Returns the index for the next sibling. A backslash right after the name means the existing
    ''' one had no index, so the result is 1. Otherwise Val reads n from "(n)..." and the result is
    ''' n+1.
    ''' </summary>
    Private Function GetElementIndexFromPath(ByVal CheckPathWithElement As String, _
                                             ByVal Path As String) As Integer

        '-> Absolutes Element
        Dim s As String
        Dim i As Integer
        s = Mid(Path, CheckPathWithElement.Length + 1)
        If Mid(s, 1, 1) = "\" Then Return 1
        i = CInt(Val(Mid(s, 2))) + 1
        Return i
    End Function

    Private Function ElementPathToString(ByRef ElementPath() As String, _
                                         ByVal AttributeName As String) As String

        Dim s As String
        Dim i As Integer

        s = ""
        For i = 0 To ElementPath.Length - 1
            s = s & ElementPath(i) & "\"
        Next i
        If AttributeName <> "" Then
            s = s & "@" & AttributeName
        Else
            s = Mid(s, 1, s.Length - 1)
        End If
        Return s
    End Function

    Private Function ElementNameWithoutIndex(ByVal ElementName As String) As String
        'z.B. Matrix(1) -> Matrix
        Dim i As Integer
        i = InStr(ElementName, "(")
        If i > 0 Then
            Return Mid(ElementName, 1, i - 1)
        Else
            Return ElementName
        End If
    End Function

    ''' <summary>
    ''' Reads the digits between the parentheses and adds one, while a name without "(" counts as
    ''' the first element, 1.
    ''' </summary>
    Private Function GetElementIndex(ByVal ElementName As String) As Integer
        'z.B. Matrix(1) -> 2
        Dim pos1, pos2 As Integer
        pos1 = InStr(ElementName, "(")
        If pos1 > 0 Then
            pos1 = pos1
            pos2 = InStr(ElementName, ")")
            Return CInt(Val(Mid(ElementName, pos1 + 1, pos2 - pos1 - 1))) + 1
        Else
            Return 1
        End If
    End Function

    'Mit ReturnAttribute = "" wird der Element-Wert zurück geliefert
    Public Function GetValue(ByVal Path As String, _
                             ByVal ReturnAttribute As String) As String
        Dim Value As String

        ' Example: Path "IODevice" with ReturnAttribute "xmlns" becomes "IODevice\@xmlns". An
        ' empty Path with an attribute becomes "@xmlns" style keys such as "@encoding".
        If Path <> "" And ReturnAttribute <> "" Then
            Path = Path & "\@" & ReturnAttribute
        End If
        If Path = "" And ReturnAttribute <> "" Then
            Path = Path & "@" & ReturnAttribute
        End If

        'wenn nicht (n) dahinter steht, dann nur Col_IODD nutzen
        If InStr(Path, "(") = 0 Then
            Value = Col_IODD(Path)
        Else
            Path = ElementPathClear0(Path)
            Value = Col_IODD(Path)
        End If

        Return Value
    End Function

    Public Function GetNumberOfElements(ByVal Path As String) As Integer
        Dim number As Integer
        Dim Element As String
        Dim AllKeys() As String
        Dim pos1, pos2 As Integer
        Dim AnzElemMaxStufe As Integer = 0

        ' Counts the siblings named by the last segment of Path by taking the highest index found
        ' in the keys plus one. Example: with keys "R\P\Item\@a" and "R\P\Item(2)\@a", the path
        ' "R\P\Item" gives 3. Keys that only share the prefix, such as "R\P\ItemX...", are skipped
        ' by the character test.
        Path = ElementPathClear0(Path) 'Path Index Te.. (n) -> Te..
        AllKeys = Col_IODD.AllKeys
        For Each Element In AllKeys
            If Mid(Element, 1, Path.Length) = Path Then
                If Mid(Element, Path.Length + 1, 1) = "(" Then
                    pos1 = Path.Length + 1
                    pos2 = InStr(Mid(Element, pos1), ")") + pos1 - 1
                    number = CInt(Val(Mid(Element, pos1 + 1, pos2 - pos1 - 1))) + 1
                    If number > AnzElemMaxStufe Then AnzElemMaxStufe = number
                ElseIf Mid(Element, Path.Length + 1, 1) = "\" Then
                    number = 1
                    If number > AnzElemMaxStufe Then AnzElemMaxStufe = number
                End If
            End If
        Next Element
        Return AnzElemMaxStufe
    End Function

    ''' <summary>
    ''' Removes every "(n)" whose number is 0 and keeps the others. Example: "A(0)\B(2)\C(0)"
    ''' becomes "A\B(2)\C". After a removal the search restarts at the cut position, because the
    ''' string has shrunk.
    ''' </summary>
    Private Function ElementPathClear0(ByVal Path As String) As String
        Dim pos1, pos2, offset As Integer
        offset = 1
        Do
            pos1 = InStr(Mid(Path, offset), "(")
            If pos1 = 0 Then Exit Do
            pos1 = pos1 + offset - 1
            pos2 = InStr(Mid(Path, offset), ")") + offset - 1
            offset = pos2 + 1
            If Val(Mid(Path, pos1 + 1, pos2 - pos1 - 1)) = 0 Then 'Path Index 0 -> entfernen
                Path = Mid(Path, 1, pos1 - 1) & Mid(Path, pos2 + 1)
                offset = pos1
            End If
        Loop
        Return Path
    End Function

End Class
