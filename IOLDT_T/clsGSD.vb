''' <summary>
''' Base for module description readers: subclasses fill Modules through Import, and lookups here
''' only read Modules and SlotDefinitions.
''' </summary>
Public MustInherit Class clsBaseGSD
    Private Attributes() As s_Attribute
    Public Modules() As s_Module = {}
    Public SlotDefinitions() As s_SlotDefinition

    Public Structure s_Module
        Public Name As String
        Public Config() As Byte
        Public Reference As ULong
        Public NbOfInputData As UShort
        Public NbOfOutputData As UShort
        Public ExtParDataLen As Integer
        Public Param() As Byte
        Public IsRead As Boolean
    End Structure
    Private Structure s_Attribute
        Public Name As String
        Public Wert As String
    End Structure
    Public MustOverride Function Import(ByVal GSD As String, ByVal ModulID As String, ByVal IsSTEP7 As Boolean) As Boolean

    ''' <summary>
    ''' The name is matched without regard to case. Both a missing name and an empty attribute list
    ''' return "", so an attribute stored as "" looks the same as one that is absent.
    ''' </summary>
    Public Function GetAttribute(ByVal Name As String) As String
        If Not IsNothing(Attributes) Then
            For i As Integer = 0 To Attributes.Length - 1 'Alle Keywords
                If LCase(Attributes(i).Name) = LCase(Name) Then ' Loop bis Attribut gefunden
                    Return Attributes(i).Wert
                End If
            Next
            Return ""
        End If
        Return ""
    End Function
    ''' <summary>
    ''' An existing name, matched without regard to case, is overwritten in place, and the stored
    ''' Name takes the casing of the latest call. Any other name is appended at the end.
    ''' </summary>
    Public Sub PutAttribute(ByVal Name As String, ByVal Wert As String)
        Dim p As Integer = -1

        If IsNothing(Attributes) Then
            ReDim Attributes(0)
            p = 0
        Else
            For i As Integer = 0 To Attributes.Length - 1
                If UCase(Attributes(i).Name) = UCase(Name) Then
                    p = i
                    Exit For
                End If
            Next
            If p = -1 Then
                ReDim Preserve Attributes(Attributes.Length)
                p = Attributes.Length - 1
            End If
        End If

        Attributes(p).Name = Name
        Attributes(p).Wert = Wert
    End Sub

#Region "Modules und Module Configs"
    Public Structure s_SlotDefinition
        Public Slot As Integer
        Public Name As String
        Public Default_Module As ULong
        Public Modules() As ULong
    End Structure

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''  Slot Definitionen aus GSD holen
    ''' </summary>
    ''' <returns>Array mit SlotDefinitionen</returns>
    ''' -----------------------------------------------------------------------------
    Public Function GetSlotDefinition() As s_SlotDefinition()
        Return SlotDefinitions
    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''  Modul zu Reference liefern
    ''' </summary>
    ''' <param name="Reference">ID des Moduls</param>
    ''' <returns>s_Modul</returns>
    ''' -----------------------------------------------------------------------------
    Public Overridable Function GetModule(ByVal Reference As ULong) As s_Module
        ' When nothing matches, this returns a default s_Module whose Name, Config and Param are
        ' Nothing. Callers have to check those fields to detect that there was no match.
        Dim m As New s_Module
        If Not IsNothing(Modules) Then
            For i As Integer = 0 To Modules.Length - 1
                If Modules(i).Reference = Reference Then 'Modul gefunden*/
                    Return Modules(i)
                End If
            Next
        End If
        Return m
    End Function

#End Region
End Class

''' <summary>
''' Reads module blocks from a description snippet into Modules, appending to what is already there.
''' </summary>
Public Class clsDPSnippet
    Inherits clsBaseGSD
    ''' <summary>
    ''' GSD-Snippet parsen und Daten einlesen
    ''' </summary>
    ''' <param name="GSD">Name der GSD-Datei (incl. Pfad)</param>
    ''' <param name="ModulID">Module-Reference für GSD-Datei (wenn ModulID ="" wird als Default das erste Modul im Snippet geladen)</param>
    ''' <returns>True Wenn alles o.k.</returns>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function Import(ByVal GSD As String, ByVal ModulID As String, ByVal IsSTEP7 As Boolean) As Boolean
        If IsNothing(GSD) Then Return False

        ' Dir returns "" when the path does not exist.
        If GSD = "" OrElse Dir(GSD) = "" Then Return False

        Dim Buffer As String = My.Computer.FileSystem.ReadAllText(GSD)
        ' Splitting on both CR and LF leaves an empty entry between them in each CRLF pair. The
        ' empty-line filter below drops those entries.
        Dim LinesG() As String = Buffer.Split(ControlChars.CrLf.ToCharArray)

        Dim Lines() As String = {}
        If Not IsNothing(LinesG) Then
            For i As Integer = 0 To LinesG.Count - 1
                Dim s As String = CleanLine(LinesG(i))
                ' Lines keeps only cleaned content lines, with no blanks and no comment lines.
                If Not (Left(s, 1) = ";" Or s = "") Then
                    ReDim Preserve Lines(Lines.Length)
                    Lines(Lines.Length - 1) = s
                End If
            Next
        End If

        For i As Integer = 0 To Lines.Length - 1
            Dim SubLines() As String

            ' GetSubLines moves i to the EndModule line, so the loop resumes after the block.
            If UCase(Left(Lines(i), 6)) = UCase("Module") Then
                SubLines = GetSubLines(Lines, i, "EndModule")
                ' One malformed or unterminated block makes the import return False, but the
                ' modules appended before it stay in Modules.
                If IsNothing(SubLines) OrElse GetModulDefinition(SubLines) = False Then Return False
            End If
        Next

        Return True

    End Function
    ''' <summary>
    ''' Zeile bereinigen: Zeilenumbrüche und Leerzeichen entfernen, Kommentar ab ";" abschneiden
    ''' </summary>
    ''' <param name="line">Zeile</param>
    ''' <returns>Bereinigte Zeile</returns>
    Private Function CleanLine(ByVal line As String) As String
        line = line.Trim(ControlChars.Lf)
        line = line.Trim(" ")
        Dim AInString As Boolean = False
        ' A ";" inside double quotes does not start a comment, so in Module = "A;B" 0x10 ;x only
        ' the text from the last ";" is cut.
        For i As Integer = 1 To line.Length
            If Mid(line, i, 1) = """" Then AInString = Not AInString
            If Mid(line, i, 1) = ";" And Not AInString Then
                line = Left(line, i - 1)
                Exit For
            End If
        Next
        Return line
    End Function
    ''' <summary>
    ''' Von Lines aab i lesen, bis Zeile mit Tag EndDef auftaucht -> diese Zeilen als Sublines zurückgeben
    ''' i wird auf Endedef-Zeile gesetzt
    ''' </summary>
    ''' <param name="Lines">Stringarray mit Zeilen</param>
    ''' <param name="i">Counter, von dem weiter gescannt werden soll, bei Rückgabe = Zeilennummer endedef </param>
    ''' <param name="EndDef">Endedef-Tacg</param>
    ''' <returns>Strinarray mit Zeilzen</returns>
    Private Function GetSubLines(ByRef Lines() As String, ByRef i As Integer, ByVal EndDef As String) As String()
        ' The result holds the start line through the EndDef line, and i is left on the EndDef
        ' line. Without an EndDef line the result is Nothing.
        Dim SubLines(0) As String
        SubLines(0) = Lines(i)
        Do
            i += 1
            If i >= Lines.Length Then Return Nothing
            ReDim Preserve SubLines(SubLines.Length)
            Lines(i) = CleanLine(Lines(i))
            SubLines(SubLines.Length - 1) = Lines(i)

        Loop While Not UCase(Left(Lines(i), EndDef.Length)) = UCase(EndDef)
        Return SubLines
    End Function
    ''' <summary>
    ''' zeilen im GSD eines Moduls verarbeiten -> Speichern in Modules-Array
    ''' </summary>
    Private Function GetModulDefinition(ByVal Lines() As String) As Boolean
        ' Lines(0) must read Module = "Name" followed by hex bytes. Lines(1) holds the reference,
        ' and Lines(2) may hold the parameter bytes or the end line.
        If Lines.Length < 3 Then Return False
        If InStr(Lines(0), "=") = 0 Then Return False
        Dim s As String = Mid(Lines(0), InStr(Lines(0), "=") + 1, Lines(0).Length).Trim(" ")
        If Not Mid(s, 1, 1) = """" Then Return False
        s = Mid(s, 2, s.Length)
        If InStr(s, """") = 0 Then Return False
        Dim ModulName As String = Left(s, InStr(s, """") - 1)
        s = Mid(s, InStr(s, """") + 1, s.Length).Trim(" ")
        ' Each byte takes 6 characters ("0xNN, "), and the last one lacks ", ". For "0x13, 0x20"
        ' (10 characters), (10+2)\6 = 2 bytes, read from positions 3 and 9.
        Dim l As Integer = (s.Length + 2) \ 6
        Dim Config(l - 1) As Byte
        For i As Integer = 0 To l - 1
            Config(i) = Val("&H" & Mid(s, 6 * i + 3, 2))
        Next

        Dim Ref As String = Lines(1)

        Dim Prm_s As String = "Ext_User_Prm_Data_Const(0) ="
        Dim ParamX() As Byte = {}
        ' This matches only the exact text and spacing in Prm_s. If it does not match, Param stays
        ' empty and ExtParDataLen is 0.
        If InStr(Lines(2), Prm_s) > 0 Then
            Dim px As String = Trim(Mid(Lines(2), Prm_s.Length + 1))
            Dim lx As Integer = (px.Length + 2) \ 6
            ReDim ParamX(lx - 1)
            For i As Integer = 0 To lx - 1
                ParamX(i) = Val("&H" & Mid(px, 6 * i + 3, 2))
            Next
        End If
        'Moduls folgen
        ReDim Preserve Modules(Modules.Length)
        Modules(Modules.Length - 1).Name = ModulName
        Modules(Modules.Length - 1).Config = Config
        ' Val reads the leading number, so a non-numeric reference gives 0.
        Modules(Modules.Length - 1).Reference = Val(Ref)
        Modules(Modules.Length - 1).ExtParDataLen = ParamX.Length
        Modules(Modules.Length - 1).Param = ParamX
        ' IsRead starts False so that the GetModule override can hand this entry out once.
        Modules(Modules.Length - 1).IsRead = False

        ' With fewer than two config bytes, both sizes stay 0.
        If Config.Length > 1 Then

            ' The top two bits of the first byte select the direction. In the length byte, bit 6
            ' counts words, and the length is the low 6 bits plus 1, e.g. &H43 gives (3+1)*2 = 8.
            Select Case Config(0) And &HC0
                Case &H0    'Kein Datenobjekt          00xxxxxx
                    Modules(Modules.Length - 1).NbOfInputData = 0
                    Modules(Modules.Length - 1).NbOfOutputData = 0
                Case &H40   'Inputdatenobjekt          01xxxxxx (Inputword)
                    Dim j As Integer
                    If Config(1) And 64 Then
                        j = 2
                    Else
                        j = 1
                    End If
                    Modules(Modules.Length - 1).NbOfInputData = ((Config(1) And 63) + 1) * j
                    Modules(Modules.Length - 1).NbOfOutputData = 0

                Case &H80   'Outputdatenobjekt         10xxxxxx (Outputbyte)
                    Dim j As Integer
                    If Config(1) And 64 Then
                        j = 2
                    Else
                        j = 1
                    End If
                    Modules(Modules.Length - 1).NbOfInputData = 0
                    Modules(Modules.Length - 1).NbOfOutputData = ((Config(1) And 63) + 1) * j
                ' Here Config(1) gives the output length and Config(2) the input length, so three
                ' bytes are needed; with two the module is refused.
                Case &HC0   'Input- Outputdatenobjekt  11xxxxxx (Inputbyte, Outputbyte)
                    If Config.Length < 3 Then Return False
                    Dim j As Integer
                    If Config(1) And 64 Then
                        j = 2
                    Else
                        j = 1
                    End If
                    Modules(Modules.Length - 1).NbOfOutputData = ((Config(1) And 63) + 1) * j
                    If Config(2) And 64 Then
                        j = 2
                    Else
                        j = 1
                    End If
                    Modules(Modules.Length - 1).NbOfInputData = ((Config(2) And 63) + 1) * j
            End Select
        End If
        Return True
    End Function

#Region "Modules und Module Configs"
    ''' -----------------------------------------------------------------------------
    ''' <summary>
    '''  Modul zu Reference liefern
    ''' </summary>
    ''' <param name="Reference">ID des Moduls</param>
    ''' <returns>s_Modul</returns>
    ''' -----------------------------------------------------------------------------
    Public Overrides Function GetModule(ByVal Reference As ULong) As s_Module
        ' Each matching module is returned only once. Repeated calls with the same reference
        ' return successive modules, then a default s_Module once all of them are read.
        Dim m As New s_Module
        If Not IsNothing(Modules) Then
            For i As Integer = 0 To Modules.Length - 1
                If Modules(i).Reference = Reference And Not Modules(i).IsRead = True Then 'Modul gefunden*/
                    ' This sets the flag on the array entry itself, so the copy returned also has
                    ' IsRead True.
                    Modules(i).IsRead = True ' Muss markiert werden !
                    Return Modules(i)
                End If
            Next
        End If
        Return m
    End Function

#End Region
End Class
