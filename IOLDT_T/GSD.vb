' Reads device description files into the Modules and SlotDefinitions arrays inherited from
' clsBaseGSD, with one Import override per format. clsGSDDP reads a line-based text file. It
' cleans each line of comments and blanks, then walks the keyword blocks, turning each Module
' block into a Modules entry and each Slot line of a SlotDefinition block into a SlotDefinitions
' entry. clsGSDPN reads an XML file through clsXML path queries and stores device attributes with
' PutAttribute. It adds one Modules entry per ModuleItem, then derives one SlotDefinitions entry
' per distinct allowed slot number. Both Import overrides return False for an unusable path.
Option Strict Off
Option Explicit On

Imports System.IO
Imports IOLDT_C
Imports IOLDT_C.modCommon


''' <summary>
''' Text-format reader. Its results go only into inherited state, and the append idiom is used
''' throughout, so each Import call on the same instance adds to the Modules and SlotDefinitions
''' already there.
''' </summary>
Public Class clsGSDDP
       Inherits clsBaseGSD

       ''' <summary>
       ''' Works in two passes: first it collects the cleaned, non-empty lines into ZLine, then it
       ''' scans ZLine for block keywords.
       ''' </summary>
       Public Overrides Function Import(ByVal GSD As String, ByVal ModulID As String, ByVal IsSTEP7 As Boolean) As Boolean

           Dim ModulReference As ULong
           Dim File As String
           Dim SchnitteZeilen() As String
           Dim i As Integer
           Dim ALine As String
           Dim ZLine() As String
           Dim ILine As Integer

           Dim PrmText() As String
           Dim ExtUserPrmData() As String
           Dim Module_() As String
           Dim SlotDefinition() As String
           Dim X_Unit_Diag_Area() As String
           Dim UnitDiagType() As String

           ' A Nothing path, a path Dir cannot find, or an empty path ends the import with False
           ' before any file access.
           If IsNothing(GSD) Then Import = False : Exit Function
           If Dir(GSD) = "" Or GSD = "" Then Import = False : Exit Function

           File = My.Computer.FileSystem.ReadAllText(GSD)
           ' Splitting on CR and LF as separate characters turns each CRLF pair into a line
           ' followed by an empty entry; the filter below drops those empty entries.
           SchnitteZeilen = File.Split(vbCrLf.ToCharArray)

           ' ZLine starts as an empty array so the grow-by-one-then-write-last idiom also works
           ' for the first kept line.
           ReDim ZLine(-1)

           If Not IsNothing(SchnitteZeilen) Then

               For i = 0 To SchnitteZeilen.Count - 1

                   ALine = CleanLine(SchnitteZeilen(i))

                   ' Lines that are empty after cleaning, including lines that held only a
                   ' comment, are skipped, so ZLine holds only content lines in file order.
                   If Left(ALine, 1) <> ";" And ALine <> "" Then
                       ReDim Preserve ZLine(ZLine.Length)
                       ZLine(ZLine.Length - 1) = ALine
                   End If

               Next i

           End If


           ' ILine is passed by reference to GetSubLines, which leaves it on the block's end line.
           ' The loop's own increment then resumes after the block, so lines inside a block are
           ' never tested as keywords.
           For ILine = 0 To ZLine.Length - 1

               ' Keywords are matched by case-insensitive prefix and the first matching branch
               ' wins; the #Profibus_DP header matches but takes no action.
               If UCase(Left(ZLine(ILine), 12)) = UCase("#Profibus_DP") Then
               ElseIf UCase(Left(ZLine(ILine), 7)) = UCase("PrmText") Then
                   PrmText = GetSubLines(ZLine, ILine, "EndPrmText")

               ElseIf UCase(Left(ZLine(ILine), 14)) = UCase("ExtUserPrmData") Then
                   ExtUserPrmData = GetSubLines(ZLine, ILine, "EndExtUserPrmData")
               ElseIf UCase(Left(ZLine(ILine), 6)) = UCase("Module") Then
                   Module_ = GetSubLines(ZLine, ILine, "EndModule")

                   ' A malformed Module header aborts the whole import with False; modules
                   ' appended before it remain in Modules.
                   If GetModulDefinition(Module_) = False Then Return False
               ElseIf UCase(Left(ZLine(ILine), 14)) = UCase("SlotDefinition") Then
                   SlotDefinition = GetSubLines(ZLine, ILine, "EndSlotDefinition")
                   ' A Slot line whose value lacks the leading QM aborts the import in the same
                   ' way.
                   If GetSlotDefinition(SlotDefinition) = False Then Return False
               ElseIf UCase(Left(ZLine(ILine), 16)) = UCase("X_Unit_Diag_Area") Then
                   X_Unit_Diag_Area = GetSubLines(ZLine, ILine, "X_Unit_Diag_Area_End")
               ElseIf UCase(Left(ZLine(ILine), 12)) = UCase("UnitDiagType") Then
                   UnitDiagType = GetSubLines(ZLine, ILine, "EndUnitDiagType")
               End If

           Next

           ' Reaching the end returns True even when no Module or SlotDefinition block was found.
           Return True

       End Function

       ''' <summary>
       ''' Normalises one raw line: it strips surrounding LF and space characters, then cuts off the
       ''' first unquoted ; and everything after it. Example: Slot(1) = "A;B" 1 1 ;note becomes
       ''' Slot(1) = "A;B" 1 1 followed by one space, because trimming happens before the cut.
       ''' </summary>
       Private Function CleanLine(ByVal line As String) As String

           'remove blanks at the begin and end of the line
           line = line.Trim(vbLf.ToCharArray)
           ' Only space characters are trimmed here; other whitespace such as tabs is kept.
           line = line.Trim(CChar(" "))

           'remove ";" and all right of the ";" if they are not in an character string
           Dim IsChar As Boolean = False
           Dim i As Integer
           ' Mid$ is 1-based, so i runs from 1 to the length. IsChar flips on every double quote,
           ' so a semicolon between an odd-numbered quote and the next one is kept.
           For i = 1 To line.Length

               If CStr(Mid$(line, i, 1)) = CChar("""") Then IsChar = Not (IsChar)

               If Mid$(line, i, 1) = CChar(";") And Not IsChar Then line = Left$(line, i - 1) : Exit For

           Next i

           Return line

       End Function

       ''' <summary>
       ''' Collects a keyword block starting at lines(i): the header, each following line, and the
       ''' first line whose prefix matches EndDef case-insensitively, which becomes the last
       ''' element. It moves the caller's i to that end line and writes the cleaned text back into
       ''' lines. The block must be closed within lines, because the loop has no other stop.
       ''' </summary>
       Private Function GetSubLines(ByRef lines() As String, ByRef i As Integer, ByVal EndDef As String) As String()

           Dim EndOfSubDef As Boolean = False
           Dim SubLines() As String

           ReDim SubLines(0)

           SubLines(0) = lines(i)

           Do
               i = i + 1
               ' The result grows by one per line, so a header followed directly by its end line
               ' gives a two-element array.
               ReDim Preserve SubLines(SubLines.Length)
               lines(i) = CleanLine(lines(i))
               SubLines(SubLines.Length - 1) = lines(i)

               If UCase(Left(lines(i), EndDef.Length)) = UCase(EndDef) Then Exit Do

           Loop

           Return SubLines

       End Function

       ''' <summary>
       ''' When the first character equals QM, drops the first and last characters; a Wert of length
       ''' n yields the n-2 characters between them.
       ''' </summary>
       Private Function TrimQuotes(ByVal Wert As String) As String

           'remove " at the Begin and End of the string

           If Mid(Wert, 1, 1) = QM Then Wert = Mid(Wert, 2, Wert.Length - 2)

           Return Wert

       End Function

       ''' <summary>
       ''' Turns one Module block into a Modules entry. lines(0) is the header, with a quoted name
       ''' and config bytes after =; lines(1) holds the module reference number; lines(2) may carry
       ''' Ext_Module_Prm_Data_Len. Returns False only when the header lacks = or the text after it
       ''' does not start with a double quote.
       ''' </summary>
       Private Function GetModulDefinition(ByVal lines() As String) As Boolean

           Dim byteArr() As Byte
           Dim i As Integer
           Dim LenByteArr As Integer
           Dim lastByte As Integer
           Dim NbOfInput As Integer
           Dim NbOfOutput As Integer
           Dim ExtParDataLen As Integer

           Const intH = 5


           Dim Module_Name As String
           Dim ReferenceModule As String

           If InStr(lines(0), "=") = 0 Then Return False
           ' Everything after the first = is kept and space-trimmed, e.g. "Out 8" 0x20 from Module
           ' = "Out 8" 0x20.
           Dim AnLine = Mid(lines(0), InStr(lines(0), "=") + 1, lines(0).Length).Trim(" ")

           'Find and remove Name until: & Remove @Name@
           If Mid$(AnLine, 1, 1) <> """" Then Return False
           AnLine = Mid$(AnLine, 2, AnLine.Length)

           ' The name runs up to the next double quote; the trimmed rest is the config byte list.
           Module_Name = Left$(AnLine, InStr(AnLine, """") - 1)
           AnLine = Mid$(AnLine, InStr(AnLine, """") + 1, AnLine.Length).Trim(" "c)

           ' Config bytes are read at a fixed stride of intH = 5 characters per 0xHH, token, with
           ' single commas between tokens and no spaces. So n tokens take 5n-1 characters and
           ' (5n-1+1)\5 = n; for 0x13,0x20 (9 characters) LenByteArr is 2.
           LenByteArr = (AnLine.Length + 1) \ intH
           ReDim byteArr(LenByteArr - 1)

           'ConfigData

           For i = 0 To LenByteArr - 1
               ' The two hex digits of token i start at 5*i+3, just after its 0x. For 0x13,0x20
               ' these are positions 3 and 8, giving &H13 = 19 and &H20 = 32.
               byteArr(i) = CByte(Val("&H" & Mid$(AnLine, intH * i + 3, 2)))
           Next i

           ' The whole second block line goes through Val, so only its leading number counts as
           ' the reference.
           ReferenceModule = lines(1)

           ExtParDataLen = 0

           ' Ext_Module_Prm_Data_Len is looked for only on the third block line; if it is anywhere
           ' else, ExtParDataLen stays 0.
           If InStr(lines(2), "Ext_Module_Prm_Data_Len") > 0 Then
               ExtParDataLen = CInt(Val(Mid(lines(2), InStr(lines(2), "=") + 1)))
           End If

           'Type
           ReDim Preserve Modules(Modules.Length)
           ' The entry is appended at the end of Modules. Name, config, reference and
           ' ExtParDataLen are set for every module; IO lengths are set only in the branches
           ' below.
           Modules(Modules.Length - 1).Name = Module_Name
           Modules(Modules.Length - 1).Config = byteArr
           Modules(Modules.Length - 1).Reference = CULng(Val(ReferenceModule))
           Modules(Modules.Length - 1).ExtParDataLen = ExtParDataLen

           'NbOfInputData, NbOfOutputData
           If byteArr.Length > 1 Then

               ' With fewer than two config bytes, no IO lengths are written. The top two bits of
               ' the first byte select the case: 0 none, 64 input only, 128 output only, 192 both.
               lastByte = byteArr(0) And &HC0 ' 168: 10101000 And 11000000 => 10000000 = 128

               If lastByte = 0 Then

                   Modules(Modules.Length - 1).NbOfInputData = 0
                   Modules(Modules.Length - 1).NbOfOutputData = 0

               ElseIf lastByte = 64 Then 'Input 64 & 192 = 64

                   ' Bit 6 (&H40) of the length byte doubles the count, and the low six bits
                   ' (&H3F) hold the count minus one. Example: &H43 gives (3+1)*2 = 8, and &H07
                   ' gives 7+1 = 8.
                   If (byteArr(1) And &H40) > 0 Then
                       'Length = 63
                       NbOfInput = 2
                   Else
                       NbOfInput = 1
                   End If

                   Modules(Modules.Length - 1).NbOfInputData = CInt(((byteArr(1) And &H3F) + 1) * NbOfInput)
                   Modules(Modules.Length - 1).NbOfOutputData = 0

               ElseIf lastByte = 128 Then 'Output 128 & 192 = 128

                   If (byteArr(1) And &H40) > 0 Then
                       'Length = 63
                       NbOfOutput = 2
                   Else
                       NbOfOutput = 1
                   End If

                   Modules(Modules.Length - 1).NbOfInputData = 0
                   Modules(Modules.Length - 1).NbOfOutputData = CInt(((byteArr(1) And &H3F) + 1) * NbOfOutput)

               ElseIf lastByte = 192 Then 'Output & Input 64 & 128 64 & 63 =63

                   ' When both directions are present, byte 1 gives the output length and byte 2
                   ' the input length, so this case needs at least three config bytes.
                   If (byteArr(1) And &H40) > 0 Then
                       NbOfOutput = 2
                   Else
                       NbOfOutput = 1
                   End If

                   Modules(Modules.Length - 1).NbOfOutputData = CInt(((byteArr(1) And &H3F) + 1) * NbOfOutput)

                   If (byteArr(2) And &H40) > 0 Then
                       NbOfOutput = 2
                   Else
                       NbOfOutput = 1
                   End If

                   Modules(Modules.Length - 1).NbOfInputData = CInt(((byteArr(2) And &H3F) + 1) * NbOfOutput)
               End If

           End If

           Return True

       End Function

       ''' <summary>
       ''' Adds one SlotDefinitions entry for each line in the block that starts with Slot(; other
       ''' lines, including the header and the end line, are ignored. Returns False at the first
       ''' Slot line whose value after = does not start with QM, keeping the entries added before
       ''' it.
       ''' </summary>
       Private Function GetSlotDefinition(ByVal lines() As String) As Boolean

           Dim i As Integer
           Dim aValue As String
           Dim aModuleReference As String
           Dim aName As String
           Dim aModules() As ULong
           Dim SlotNr As Integer

           For i = 0 To lines.Length - 1

               If UCase(Left(lines(i), 5)) = UCase("Slot(") Then

                   ' The slot number is Val of the three characters after Slot(. So Slot(1) reads
                   ' 1) as 1 and Slot(12) reads 12) as 12; at most three digits are read.
                   SlotNr = CInt(Val(Mid(lines(i), 6, 3)))

                   'Value
                   aValue = Mid(lines(i), InStr(lines(i), "=") + 1, lines(i).Length).Trim(" ")

                   'aName:
                   '-> First Char = "

                   If Not Mid(aValue, 1, 1) = QM Then
                       Return False
                   Else
                       aValue = Mid(aValue, 2, aValue.Length) ' Remove first char
                   End If

                   'aName = Delete to "
                   aName = Left(aValue, InStr(aValue, QM) - 1)
                   ' After the closing name delimiter, the value must continue with the default
                   ' module reference, a space, and the comma-separated list of allowed
                   ' references. Example: "Slot 2" 3 1,3,5 yields name Slot 2, default 3 and
                   ' Modules 1, 3, 5.
                   aValue = Mid(aValue, InStr(aValue, QM) + 1, aValue.Length).Trim(" ")

                   'aModuleReference
                   'delete to blanc
                   aModuleReference = Left(aValue, InStr(aValue, " ") - 1)
                   ' The default reference must be followed by a space and at least one allowed
                   ' reference, since the text up to the first space is taken as the default.
                   aValue = Mid(aValue, InStr(aValue, " ") + 1, aValue.Length).Trim(" ")

                   'aModules
                   'delete to blanc
                   aModules = Nothing
                   ' Each pass takes the number before the next comma, or the whole remainder when
                   ' no comma is left; Val ignores any trailing text. For 1,3,5 the array grows to
                   ' 1, then 1,3, then 1,3,5.
                   Do Until aValue = ""
                       If IsNothing(aModules) Then
                           ReDim aModules(0)
                       Else
                           ReDim Preserve aModules(aModules.Length)
                       End If
                       If InStr(aValue, ",") > 0 Then
                           aModules(aModules.Length - 1) = CULng(Val(Left(aValue, InStr(aValue, ",") - 1)))
                       Else
                           aModules(aModules.Length - 1) = CULng(Val(aValue))
                       End If
                       If InStr(aValue, ",") > 0 Then
                           aValue = Mid(aValue, InStr(aValue, ",") + 1, aValue.Length).Trim(" ")
                       Else
                           aValue = ""
                       End If
                   Loop

                   ' SlotDefinitions may still be Nothing, so the first entry is created with
                   ' ReDim rather than grown.
                   If IsNothing(SlotDefinitions) Then
                       ReDim SlotDefinitions(0)
                   Else
                       ReDim Preserve SlotDefinitions(SlotDefinitions.Length)
                   End If

                   'Type
                   SlotDefinitions(SlotDefinitions.Length - 1).Slot = SlotNr
                   SlotDefinitions(SlotDefinitions.Length - 1).Name = aName
                   SlotDefinitions(SlotDefinitions.Length - 1).Default_Module = CULng(Val(aModuleReference))
                   SlotDefinitions(SlotDefinitions.Length - 1).Modules = aModules

               End If


           Next i

           Return True


       End Function

   End Class

''' <summary>
''' XML-format reader. Element paths are built with an (index) suffix that runs over the counts
''' returned by XmlGetNumberOfElements.
''' </summary>
Public Class clsGSDPN

       Inherits clsBaseGSD

       Public Overrides Function Import(ByVal GSD As String, ByVal ModulID As String, ByVal IsSTEP7 As Boolean) As Boolean

           ' The extension test uses the last three characters, case-insensitively, so a path
           ' ending in .XML passes.
           If LCase(Right$(GSD, 3)) <> "xml" Then Return False

           Return ImportGSDML(GSD, ModulID)

       End Function


       ''' <summary>
       ''' Works in three stages on the whole XML text. First it reads device attributes from the
       ''' first DeviceAccessPointItem and DeviceIdentity, then it adds one Modules entry per
       ''' ModuleItem, and finally it builds SlotDefinitions from the UseableModules of that same
       ''' first access point.
       ''' </summary>
       Private Function ImportGSDML(ByVal GSD As String, ByVal ModulID As String) As Boolean

           If Dir(GSD) = "" Or GSD = "" Then Return False

           Dim xml As String
           Dim FullPath As String
           Dim PN_DAP_ID As String
           Dim PN_DAP_Vendor_ID As String
           Dim BitmapDevice As String
           Dim NbOfModules As Integer
           Dim i As Integer
           Dim j As Integer
           Dim Name As String
           Dim NbOfInputData As Integer
           Dim NbOfOutputData As Integer
           Dim ID As ULong
           Dim ModuleItemTarget As String
           Dim AllowedInSlots As String
           Dim NbOfuseableModules As Integer
           Dim i1 As Integer
           Dim TextID As String
           Dim Slots() As Integer
           Dim SortedSlots() As Integer
           Dim NbOfSlots As Integer
           Dim i3 As Integer
           Dim SlotOK As Boolean
           Dim SlotDefNbOfSlots As Integer
           Dim i4 As Integer
           Dim i5 As Integer

           Dim ModuleAllowedInSlots() As s_ModuleAllowedInSlots

           xml = My.Computer.FileSystem.ReadAllText(GSD)


           ' One clsXML instance serves every query; each call receives the whole XML text and a
           ' backslash-separated path.
           Dim myXML As New clsXML

           'bei build-in

           FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\DeviceAccessPointList\DeviceAccessPointItem(0)\Graphics\GraphicItemRef"
           ' Two lookups are chained: the GraphicItemTarget of the DeviceSymbol reference under
           ' the first access point becomes the ID searched for in GraphicsList, and that item's
           ' GraphicFile is stored as Bitmap_Device.
           PN_DAP_ID = myXML.XmlFindValue(xml, FullPath, "Type", "DeviceSymbol", "GraphicItemTarget")

           FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\GraphicsList\GraphicItem"
           BitmapDevice = myXML.XmlFindValue(xml, FullPath, "ID", PN_DAP_ID, "GraphicFile")
           PutAttribute("Bitmap_Device", BitmapDevice)


           FullPath = "ISO15745Profile\ProfileBody\DeviceIdentity\VendorName"
           ' PN_DAP_ID serves as a scratch variable here and below; only its value at each
           ' PutAttribute call matters.
           PN_DAP_ID = myXML.XmlGetValue(xml, FullPath, "Value")
           PutAttribute("Vendor_Name", PN_DAP_ID)

           FullPath = "ISO15745Profile\ProfileBody\DeviceIdentity"
           PN_DAP_Vendor_ID = myXML.XmlGetValue(xml, FullPath, "VendorID")
           PN_DAP_ID = myXML.XmlGetValue(xml, FullPath, "DeviceID")
           PutAttribute("VendorID", PN_DAP_Vendor_ID)
           PutAttribute("DeviceID", PN_DAP_ID)

           'Modules

           FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem"
           ' A Modules entry is appended for each ModuleItem in document order, whether or not the
           ' access point lists it as usable.
           NbOfModules = myXML.XmlGetNumberOfElements(xml, FullPath)

           For i = 0 To NbOfModules - 1

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem" & "(" & i & ")"
               ' The ident number goes through GetVal and Val into a ULong. Slots are tied to
               ' modules by this same key later on.
               ID = CULng(Val(GetVal(myXML.XmlGetValue(xml, FullPath, "ModuleIdentNumber"))))

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem" & "(" & i & ")" & "\ModuleInfo\Name"
               TextID = myXML.XmlGetValue(xml, FullPath, "TextId")

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ExternalTextList\PrimaryLanguage\Text"
               ' The module name is resolved through the TextId of ModuleInfo\Name into the
               ' PrimaryLanguage text list, then trimmed.
               Name = Trim(myXML.XmlFindValue(xml, FullPath, "TextId", TextID, "Value"))

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem" & "(" & i & ")" & "\VirtualSubmoduleList\VirtualSubmoduleItem(0)\IOData\Input\DataItem"
               ' Input and output byte counts come only from the first DataItem of the first
               ' VirtualSubmoduleItem. Val gives 0 for text that starts with no digits.
               NbOfInputData = CInt(Val(myXML.XmlGetValue(xml, FullPath, "Length")))

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem" & "(" & i & ")" & "\VirtualSubmoduleList\VirtualSubmoduleItem(0)\IOData\Output\DataItem"
               NbOfOutputData = CInt(Val(myXML.XmlGetValue(xml, FullPath, "Length")))

               'Modul zur Liste geben
               If IsNothing(Modules) Then
                   ' Modules may still be Nothing, so the first entry is created with ReDim rather
                   ' than grown.
                   ReDim Modules(0)
               Else
                   ReDim Preserve Modules(Modules.Length)
               End If

               'Type
               Modules(Modules.Length - 1).Name = Name
               Modules(Modules.Length - 1).NbOfInputData = NbOfInputData
               Modules(Modules.Length - 1).NbOfOutputData = NbOfOutputData
               Modules(Modules.Length - 1).Reference = ID

           Next i

           'Nur den Modulen erlaubten Slots finden
           ModuleAllowedInSlots = Nothing
           ' Only the first DeviceAccessPointItem's UseableModules decide which slots exist and
           ' which modules each slot accepts.
           FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\DeviceAccessPointList\DeviceAccessPointItem(0)\UseableModules\ModuleItemRef"
           NbOfuseableModules = myXML.XmlGetNumberOfElements(xml, FullPath)

           For i1 = 0 To NbOfuseableModules - 1

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\DeviceAccessPointList\DeviceAccessPointItem(0)\UseableModules\ModuleItemRef" & "(" & i1 & ")"
               ModuleItemTarget = myXML.XmlGetValue(xml, FullPath, "ModuleItemTarget")
               AllowedInSlots = myXML.XmlGetValue(xml, FullPath, "AllowedInSlots")

               FullPath = "ISO15745Profile\ProfileBody\ApplicationProcess\ModuleList\ModuleItem"
               ' ModuleItemTarget names a ModuleItem by its ID attribute, so it is translated to
               ' that item's ModuleIdentNumber. This matches the Reference stored on Modules
               ' above.
               ID = CULng(Val(GetVal(myXML.XmlFindValue(xml, FullPath, "ID", ModuleItemTarget, "ModuleIdentNumber"))))

               'ModuleAllowedInSlots
               If IsNothing(ModuleAllowedInSlots) Then
                   ReDim ModuleAllowedInSlots(0)
               Else
                   ReDim Preserve ModuleAllowedInSlots(ModuleAllowedInSlots.Length)
               End If

               ModuleAllowedInSlots(ModuleAllowedInSlots.Length - 1).Reference = ID
               ' Each usable module gets its sorted slot list, or Nothing when AllowedInSlots
               ' yields no numbers.
               ModuleAllowedInSlots(ModuleAllowedInSlots.Length - 1).Slots = GetSlots(AllowedInSlots)

           Next i1

           ' Next, the union of all allowed slots is built. Each slot number is added once, and
           ' the array is re-sorted after every new number, so SortedSlots stays ascending.
           If Not IsNothing(ModuleAllowedInSlots) Then

               SortedSlots = Nothing

               For i1 = 0 To ModuleAllowedInSlots.Length - 1
                   If Not IsNothing(ModuleAllowedInSlots(i1).Slots) Then
                       For i2 = 0 To ModuleAllowedInSlots(i1).Slots.Length - 1
                           If IsNothing(SortedSlots) Then
                               ReDim SortedSlots(0)
                               SortedSlots(0) = ModuleAllowedInSlots(i1).Slots(i2)
                           Else
                               ' Linear duplicate check against the slots gathered so far.
                               SlotOK = False
                               For i3 = 0 To SortedSlots.Length - 1
                                   If SortedSlots(i3) = ModuleAllowedInSlots(i1).Slots(i2) Then SlotOK = True : Exit For
                               Next i3
                               If Not SlotOK Then
                                   ReDim Preserve SortedSlots(SortedSlots.Length)
                                   SortedSlots(SortedSlots.Length - 1) = ModuleAllowedInSlots(i1).Slots(i2)
                                   'Sortieren 
                                   System.Array.Sort(SortedSlots)
                               End If
                           End If
                       Next i2
                   End If
               Next i1

               ' One SlotDefinitions entry is made per distinct slot, in ascending order. ReDim
               ' Preserve to index i3 sizes the array to exactly i3+1 entries, so it ends with as
               ' many entries as SortedSlots. Example: module A allowed in 1..3 and B in 2 4 give
               ' slots 1,2,3,4, and slot 2 receives Modules A then B.
               If Not IsNothing(SortedSlots) Then
                   For i3 = 0 To SortedSlots.Length - 1
                       ReDim Preserve SlotDefinitions(i3)
                       SlotDefinitions(i3).Slot = SortedSlots(i3)
                       For i4 = 0 To ModuleAllowedInSlots.Length - 1
                           If Not IsNothing(ModuleAllowedInSlots(i4).Slots) Then
                               For i5 = 0 To ModuleAllowedInSlots(i4).Slots.Length - 1
                                   ' A slot's Modules list collects references in UseableModules
                                   ' order, one for each listed module whose slots contain it;
                                   ' Name and Default_Module are not set here.
                                   If ModuleAllowedInSlots(i4).Slots(i5) = SortedSlots(i3) Then
                                       If IsNothing(SlotDefinitions(i3).Modules) Then
                                           ReDim SlotDefinitions(i3).Modules(0)
                                       Else
                                           ReDim Preserve SlotDefinitions(i3).Modules(SlotDefinitions(i3).Modules.Length)
                                       End If
                                       SlotDefinitions(i3).Modules(SlotDefinitions(i3).Modules.Length - 1) = ModuleAllowedInSlots(i4).Reference
                                   End If
                               Next i5
                           End If
                       Next i4
                   Next i3
               End If

           End If

           ' Returns True even when the file yields no modules or slots.
           Return True

       End Function

       ''' <summary>
       ''' Pairs a module's ident number with the sorted slot numbers it may occupy, as parsed by
       ''' GetSlots.
       ''' </summary>
       Private Structure s_ModuleAllowedInSlots
           Dim Reference As ULong
           Dim Slots() As Integer
       End Structure

       ''' <summary>
       ''' Parses an AllowedInSlots value made of space-separated slot numbers and a..b ranges into
       ''' a sorted Integer array; an empty string gives Nothing. Example: 1..3 5 takes the range
       ''' branch for 1,2,3, then the single-number branch for 5, and returns 1,2,3,5.
       ''' </summary>
       Private Function GetSlots(ByVal AllowedInSlots As String) As Integer()

           Dim Slots() As Integer
           Dim FirstSlot As Integer
           Dim LastSlot As Integer

           Slots = Nothing

           Do While AllowedInSlots <> ""

               AllowedInSlots = Trim(AllowedInSlots)

               ' A lone token with no space and no range is the last item of the string, so
               ' parsing ends right after it.
               If InStr(AllowedInSlots, " ") = 0 And InStr(AllowedInSlots, "..") = 0 Then
                   If IsNothing(Slots) Then
                       ReDim Slots(0)
                   Else
                       ReDim Preserve Slots(Slots.Length)
                   End If
                   Slots(Slots.Length - 1) = CInt(Val(AllowedInSlots))
                   System.Array.Sort(Slots)
                   Return Slots
               ElseIf InStr(AllowedInSlots, "..") > 0 AndAlso InStr(Trim(Left(AllowedInSlots, InStr(AllowedInSlots, "..") - 1)), " ") = 0 Then
                   ' This branch is taken only when the text before the first .. has no space,
                   ' meaning the range is the next token. For 5 1..2 the text before .. is 5 1, so
                   ' the space branch takes 5 first and the range follows on the next pass.
                   FirstSlot = CInt(Val(Left(AllowedInSlots, InStr(AllowedInSlots, "..") - 1)))
                   AllowedInSlots = Trim(Mid(AllowedInSlots, InStr(AllowedInSlots, "..") + 2, AllowedInSlots.Length))
                   If InStr(AllowedInSlots, " ") > 0 Then
                       LastSlot = CInt(Val(Left(AllowedInSlots, InStr(AllowedInSlots, " ") - 1)))
                       AllowedInSlots = Trim(Mid(AllowedInSlots, InStr(AllowedInSlots, " ") + 1, AllowedInSlots.Length))
                   Else
                       LastSlot = CInt(Val(AllowedInSlots))
                       AllowedInSlots = ""
                   End If
                   ' A reversed range such as 4..2 adds nothing, but its text is still consumed.
                   If LastSlot >= FirstSlot Then
                       For i2 = FirstSlot To LastSlot
                           If IsNothing(Slots) Then
                               ReDim Slots(0)
                           Else
                               ReDim Preserve Slots(Slots.Length)
                           End If
                           Slots(Slots.Length - 1) = i2
                       Next i2
                       System.Array.Sort(Slots)
                   End If
               ElseIf InStr(AllowedInSlots, " ") > 0 Then
                   ' Takes the first space-separated number and continues with the rest of the
                   ' string.
                   If IsNothing(Slots) Then
                       ReDim Slots(0)
                   Else
                       ReDim Preserve Slots(Slots.Length)
                   End If
                   Slots(Slots.Length - 1) = CInt(Val(Left(AllowedInSlots, InStr(AllowedInSlots, " ") - 1)))
                   AllowedInSlots = Trim(Mid(AllowedInSlots, InStr(AllowedInSlots, " ") + 1, AllowedInSlots.Length))
                   ' Sorting after each addition keeps Slots ascending whatever the input order;
                   ' duplicate numbers are kept.
                   System.Array.Sort(Slots)
               End If

           Loop

           ' Reached when the string is used up after a range, or was empty from the start; in
           ' that case Slots may still be Nothing.
           Return Slots

       End Function

   End Class
