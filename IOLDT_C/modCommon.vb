Imports System.IO
Imports System.Security.Principal
Imports System.Security.AccessControl
Imports System.Text

''' <summary>
''' Module fields start in the order they are declared, so Custom must stay above cTitel and
''' PathUserData, which call into Custom.AddIn during module initialization.
''' </summary>
Public Module modCommon


    '---------------------------------------------------------------------------------------------------------------
    ' Custom-Konstanten
    '---------------------------------------------------------------------------------------------------------------
    Public Custom As New clsCustom

    '---------------------------------------------------------------------------------------------------------------
    ' Software-Bezeichnung
    '---------------------------------------------------------------------------------------------------------------
    Public cTitel As String = Custom.AddIn.C2

    '---------------------------------------------------------------------------------------------------------------
    ' Textdatei mit Texten für die Oberfläche
    '---------------------------------------------------------------------------------------------------------------
    Public Const c_FileName_Text As String = "IO-Link Device Tool - Texts.xml"

    '---------------------------------------------------------------------------------------------------------------
    ' Stamm-Dateiname für Hilfe-Datei
    '---------------------------------------------------------------------------------------------------------------
    Public Const c_FileName_PDF_Help As String = "IO-Link Device Tool - "
    '---------------------------------------------------------------------------------------------------------------
    ' Pfad zum Datenpfad des aktuellen Users
    '---------------------------------------------------------------------------------------------------------------
    Public PathUserData As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData) & "\" & Custom.AddIn.C3 & "\" & Custom.AddIn.C21

    '---------------------------------------------------------------------------------------------------------------
    ' Zeit in Sekunden, nach der UDP-Meldungen automatisch entfernt werden
    '---------------------------------------------------------------------------------------------------------------
    Public Const cUDPIdleTime As Integer = 3

    '---------------------------------------------------------------------------------------------------------------
    ' Zeit in Sekunden, nach der eine UDP-Meldung als verloren gelten kann
    '---------------------------------------------------------------------------------------------------------------
    Public Const cUDPIdleLost As Integer = 5

    ''' <summary>
    ''' Holds one double-quote character, because a doubled quote inside a VB literal stands for a
    ''' single one.
    ''' </summary>
    Public Const QM As String = """"

    '---------------------------------------------------------------------------------------------------------------
    ' Adresse der letzten gezielten Master-Suche ("" = Suche wie beim Öffnen)
    '---------------------------------------------------------------------------------------------------------------
    Public DefaultSearchIP As String = ""

    '---------------------------------------------------------------------------------------------------------------
    ' Ordner für heruntergeladene IODD-Archive (wird bei Bedarf angelegt)
    '---------------------------------------------------------------------------------------------------------------
    Public ReadOnly Property cTempDownloads() As String
        Get
            ' CreateDirectory does nothing when the folder already exists, so every read returns
            ' an existing path below PathUserData and creates it on first use.
            Dim Folder As String = PathUserData & "\Temp Downloads"
            My.Computer.FileSystem.CreateDirectory(Folder)
            Return Folder
        End Get
    End Property

    '---------------------------------------------------------------------------------------------------------------
    ' CatalogFiles: die Dateien eines Katalog-Imports: die Datei DDFile in Path, oder die Dateien nach Pattern im
    ' Ordner (und seinen Unterordnern), jeweils als Path & "\" & Name
    '---------------------------------------------------------------------------------------------------------------
    Public Function CatalogFiles(ByVal Path As String, ByVal Range As CatalogUIInterface.eRange, ByVal DDFile As String, ByVal Pattern As String) As List(Of String)
        ' Builds each path as Path plus a backslash plus the file name, keeping Path in the form
        ' it was given. A single DDFile is returned without checking that it exists.
        Dim Files As New List(Of String)
        If Range = CatalogUIInterface.eRange.FromFile Then
            Files.Add(Path & "\" & DDFile)
            Return Files
        End If
        ' Only the top level is listed here and subfolders are reached by the recursion below, so
        ' a folder's own files come before those of its subfolders.
        For Each f In My.Computer.FileSystem.GetFiles(Path, FileIO.SearchOption.SearchTopLevelOnly, Pattern)
            Files.Add(Path & "\" & IO.Path.GetFileName(f))
        Next
        If Range = CatalogUIInterface.eRange.FromDirAndSubDir Then
            ' Recurses with an empty DDFile, since the FromFile branch is not reached again.
            ' Example: Path C:\A holding a.xml and a subfolder B with b.xml, with Pattern *.xml,
            ' gives C:\A\a.xml and then C:\A\B\b.xml.
            For Each d In My.Computer.FileSystem.GetDirectories(Path)
                Files.AddRange(CatalogFiles(Path & "\" & IO.Path.GetFileName(d), Range, "", Pattern))
            Next
        End If
        Return Files
    End Function

    '---------------------------------------------------------------------------------------------------------------
    ' UnzipTo: entpackt ein ZIP-Archiv in einen Ordner, vorhandene Dateien werden überschrieben
    '---------------------------------------------------------------------------------------------------------------
    Public Sub UnzipTo(ByVal ZipFile As String, ByVal Folder As String)
        ' The Using block closes the archive even when an extraction throws; the exception still
        ' reaches the caller, and files written before it stay on disk.
        Using Archive As IO.Compression.ZipArchive = IO.Compression.ZipFile.OpenRead(ZipFile)
            For Each Entry In Archive.Entries
                ' Entries with an empty Name are folder entries. They are skipped because the
                ' folders are created from the paths of the file entries below.
                If Entry.Name = "" Then Continue For
                Dim Target As String = Folder & "\" & Entry.FullName.Replace("/", "\")
                ' GetPath strips the file name from Target, which gives the folder that must exist
                ' before ExtractToFile can write. The True argument then replaces any file already
                ' at that path.
                My.Computer.FileSystem.CreateDirectory(GetPath(Target))
                IO.Compression.ZipFileExtensions.ExtractToFile(Entry, Target, True)
            Next
        End Using
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' IODD Library
    '---------------------------------------------------------------------------------------------------------------
    Public xLib As New clsXML

    '---------------------------------------------------------------------------------------------------------------
    ' CRC-Check
    '---------------------------------------------------------------------------------------------------------------
    Public Checker As New clsCRC

    '---------------------------------------------------------------------------------------------------------------
    ' Texte
    '---------------------------------------------------------------------------------------------------------------
    Public Texts As New clsText(My.Application.Info.DirectoryPath & "\" & c_FileName_Text)

    ''' <summary>
    ''' char is an alias of chr, so both select the same branch in DisplayByteString and
    ''' GetByteStringInput.
    ''' </summary>
    Public Enum eFormat
        hex
        dec
        chr
        [char] = chr
    End Enum

    ''' <summary>
    ''' Delegates to Texts.Getmsg and falls back to DefaultText itself when Texts is Nothing.
    ''' </summary>
    Public Function msg(ByVal TextId As String, ByVal DefaultText As String) As String
        If Not IsNothing(Texts) Then
            Return Texts.Getmsg(TextId, DefaultText)
        Else
            Return DefaultText
        End If
    End Function
    '---------------------------------------------------------------------------------------------------------------
    ' GetFile
    '
    ' Extrahiert nur den Dateiname aus einem Dateinamen mit Pfad
    '---------------------------------------------------------------------------------------------------------------
    Function GetFile(ByVal FileWithPath As String) As String
        ' Scans backwards for the last backslash or forward slash and returns what follows it.
        ' C:\a\b.txt gives b.txt. A name without any separator comes back whole because ix ends at
        ' 0, and a path ending in a separator gives an empty string.
        Dim ix As Integer = Len(FileWithPath)
        While ix >= 1
            If Mid(FileWithPath, ix, 1) = "\" Or Mid(FileWithPath, ix, 1) = "/" Then Exit While
            ix -= 1
        End While
        GetFile = Mid(FileWithPath, ix + 1)
    End Function
    ''' <summary>
    ''' Uses the same backward scan as GetFile, then removes only the last extension: dir/x.tar.gz
    ''' gives x.tar.
    ''' </summary>
    Function GetFileWOE(ByVal FileWithPath As String) As String
        Dim ix As Integer = Len(FileWithPath)
        While ix >= 1
            If Mid(FileWithPath, ix, 1) = "\" Or Mid(FileWithPath, ix, 1) = "/" Then Exit While
            ix -= 1
        End While
        GetFileWOE = IO.Path.GetFileNameWithoutExtension(Mid(FileWithPath, ix + 1))
    End Function


    '---------------------------------------------------------------------------------------------------------------
    ' GetPath
    '
    ' Extrahiert den Pfad ohne Slash aus einem Ordner oder Dateinamen
    '---------------------------------------------------------------------------------------------------------------
    Function GetPath(ByVal fileName As String) As String
        ' Nothing, and strings without any separator, give an empty string. This check also keeps
        ' the loop below from running past the start of the string.
        If IsNothing(fileName) Then Return ""
        If InStr(fileName, "\") = 0 And InStr(fileName, "/") = 0 Then Return ""
        ' Cuts characters from the end until the last one is a separator, then drops that
        ' separator too: C:\a\b.txt gives C:\a, and C:\a\ also gives C:\a.
        While Right(fileName, 1) <> "\" And Right(fileName, 1) <> "/"
            fileName = Left(fileName, Len(fileName) - 1)
        End While
        Return Left(fileName, Len(fileName) - 1)
    End Function
    ''' <summary>
    ''' Trims like GetPath but then always appends a backslash, even when the separator found was a
    ''' forward slash: a/b.txt gives a\, and text without a separator gives an empty string.
    ''' </summary>
    Function GetPathWithSlash(ByVal path As String) As String
        If InStr(path, "\") = 0 And InStr(path, "/") = 0 Then Return ""
        While Right(path, 1) <> "\" And Right(path, 1) <> "/"
            path = Left(path, Len(path) - 1)
        End While
        path = Left(path, Len(path) - 1)
        Return path & "\"
    End Function

    ''' <summary>
    ''' Starts with Trailer and then copies Text character by character, replacing each character
    ''' outside A to Z, a to z and 0 to 9 with one Filler. With the defaults, Temp 1.5 becomes
    ''' ID_Temp_1_5, and Nothing or empty Text gives just the Trailer.
    ''' </summary>
    Function StrToName(ByVal Text As String, Optional ByVal Trailer As String = "ID_", Optional ByVal Filler As String = "_") As String
        Dim StringName As String = Trailer
        Dim ix As Integer
        If IsNothing(Text) Then Text = ""
        For ix = 0 To Text.Length - 1
            ' Mid is 1-based, hence ix + 1 on the 0-based counter; the three accepted ranges fall
            ' through to the append after the Select.
            Select Case Mid(Text, ix + 1, 1)
                Case "A" To "Z"
                Case "a" To "z"
                Case "0" To "9"
                Case Else
                    StringName &= Filler
                    Continue For
            End Select
            StringName &= Mid(Text, ix + 1, 1)
        Next

        Return StringName
    End Function

    ''' <summary>
    ''' Returns the result of the first parser that succeeds: IsDate and CDate with the current
    ''' culture, then German, US, Swiss German and French formats in that order. A day-month string
    ''' that the current culture rejects is therefore read the German way before the US way. Each
    ''' failed Parse is swallowed, and a string that no culture accepts yields a fixed fallback date
    ''' rather than an error.
    ''' </summary>
    Function GetDateAndTimeFromString(ByVal DatumZeit As String) As Date
        If IsDate(DatumZeit) Then
            Return CDate(DatumZeit)
        End If
        Try
            Dim format = New System.Globalization.CultureInfo("de-DE")
            Return CDate(Date.Parse(DatumZeit, format))
        Catch ex As Exception

        End Try
        Try
            Dim format = New System.Globalization.CultureInfo("en-US")
            Return CDate(Date.Parse(DatumZeit, format))
        Catch ex As Exception

        End Try
        Try
            Dim format = New System.Globalization.CultureInfo("de-CH")
            Return CDate(Date.Parse(DatumZeit, format))
        Catch ex As Exception

        End Try
        Try
            Dim format = New System.Globalization.CultureInfo("fr-FR")
            Return CDate(Date.Parse(DatumZeit, format))
        Catch ex As Exception

        End Try

        Return CDate("2000-03-01")

    End Function
    '---------------------------------------------------------------------------------------------------------------
    ' Function GetVal
    ' Es wird bei Vorkommas geprüft, ob auch ein Punkt vorliegt
    '---------------------------------------------------------------------------------------------------------------
    Function GetVal(ByVal Value As String) As String
        ' Replaces only the first comma with a decimal point, so 1,234,5 gives 1.234,5. A 0x or 0b
        ' prefix, in either case, turns the value into its decimal form instead.
        GetVal = ""
        Dim ix As Integer

        ' Suchen nach Komma
        Dim kMAX As Integer = InStr(Value, ",")
        If kMAX > 0 Then
            For ix = 1 To Value.Length
                If ix <> kMAX Then
                    GetVal = GetVal & Mid(Value, ix, 1)
                Else
                    GetVal = GetVal & "."
                End If
            Next
        Else
            GetVal = Value
        End If

        ' Suchen nach HEX-Wert => DEC-Wert generieren
        If UCase(Left(Value, 2)) = "0X" Then
            Dim iA As Integer
            Dim sHEX As String = UCase(Right(Value, Value.Length - 2))
            For iA = 0 To sHEX.Length - 1
                ' Accepts only ASCII codes 48 to 57 and 65 to 70, which after the upper-casing
                ' above are 0-9 and A-F.
                If Not ((Asc(sHEX.Chars(iA)) >= 48 And Asc(sHEX.Chars(iA)) <= 57) Or
                    (Asc(sHEX.Chars(iA)) >= 65 And Asc(sHEX.Chars(iA)) <= 70)) Then
                    sHEX = "0"
                    Exit For
                End If
            Next
            GetVal = System.Convert.ToUInt64(sHEX, 16).ToString
        End If
        '
        ' Suchen nach Bit-Wert => DEC-Wert generieren
        If UCase(Left(Value, 2)) = "0B" Then
            Dim iA As Integer
            Dim sHEX As String = UCase(Right(Value, Value.Length - 2))
            For iA = 0 To sHEX.Length - 1
                If Not (sHEX.Chars(iA) = "0" Or sHEX.Chars(iA) = "1") Then
                    sHEX = "0"
                    Exit For
                End If
            Next
            GetVal = System.Convert.ToUInt64(sHEX, 2).ToString
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing when the file does not exist. A file that is not a readable image makes
    ''' Image.FromStream throw to the caller.
    ''' </summary>
    Public Function LoadImage(ByVal file As String) As Image
        Dim fs As FileStream
        Dim img As Image = Nothing

        If My.Computer.FileSystem.FileExists(file) Then
            ' The image keeps reading its stream, so it gets a copy in memory and the file is closed.
            fs = New FileStream(file, FileMode.Open, FileAccess.Read)
            Dim ms As New MemoryStream
            fs.CopyTo(ms)
            fs.Close()
            img = Image.FromStream(ms)
        End If

        Return img
    End Function

    ' --===================================================================================================
    Public Sub MKDIRFullControl(ByVal DirName As String)
        ' Dir with the Directory attribute returns an empty string only when nothing exists under
        ' that name, so MkDir runs only for a missing name. The access rule is added in either
        ' case.
        If Dir(DirName, FileAttribute.Directory) = "" Then
            MkDir(DirName)
        End If
        FullControlDir(DirName)
    End Sub

    ' --======================================================================================================================
    ' - DirectorySecurity security Einstellen
    ' --======================================================================================================================
    Public Sub FullControlDir(ByVal DirName As String)
        ' Grants the well-known Everyone SID full control. Every exception is swallowed, so the
        ' caller gets no sign of whether the rule was applied.
        Dim EveryoneSID As SecurityIdentifier = New SecurityIdentifier("S-1-1-0")
        Try
            AddDirectorySecurity(DirName, EveryoneSID, FileSystemRights.FullControl, AccessControlType.Allow)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddDirectorySecurity(ByVal FileName As String, _
                                     ByVal Account As SecurityIdentifier, _
                                     ByVal Rights As FileSystemRights, _
                                     ByVal ControlType As AccessControlType)
        ' Reads the folder's current access list, adds one rule of ControlType for Account and
        ' writes the merged list back, so existing rules stay. The rule carries no inheritance
        ' flags, so it covers the folder itself and does not, through this rule, reach the files
        ' inside.
        Dim myDirectory = New DirectoryInfo(FileName)
        Dim myDirectorySecurity As System.Security.AccessControl.DirectorySecurity
        myDirectorySecurity = myDirectory.GetAccessControl()
        Dim myAccessRule As FileSystemAccessRule =
            New FileSystemAccessRule(Account, Rights, ControlType)
        myDirectorySecurity.AddAccessRule(myAccessRule)
        System.IO.Directory.SetAccessControl(FileName, myDirectorySecurity)
        myDirectory.SetAccessControl(myDirectorySecurity)
    End Sub

    Public Sub FullControlFile(ByVal FileName As String)
        ' Works like FullControlDir but for a single file; errors such as a missing file or
        ' lacking rights are swallowed.
        Dim EveryoneSID As SecurityIdentifier = New SecurityIdentifier("S-1-1-0")
        Try
            AddFileSecurity(FileName, EveryoneSID, FileSystemRights.FullControl, AccessControlType.Allow)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub AddFileSecurity(ByVal FileName As String, _
                                ByVal Account As SecurityIdentifier, _
                                ByVal Rights As FileSystemRights, _
                                ByVal ControlType As AccessControlType)
        ' Get a FileSecurity object that represents the
        ' current security settings.
        Dim myFile = New FileInfo(FileName)
        ' The current rules are read first, so AddAccessRule merges into them and does not replace
        ' the file's whole access list.
        Dim myFileSecurity As FileSecurity = myFile.GetAccessControl()

        ' Add the appropriate FileSystemAccessRule to the security settings.
        Dim myAccessRule As FileSystemAccessRule =
            New FileSystemAccessRule(Account, Rights, ControlType)

        myFileSecurity.AddAccessRule(myAccessRule)

        ' Set the new access settings.
        System.IO.File.SetAccessControl(FileName, myFileSecurity)
    End Sub

    '---------------------------------------------------------------------------------------------------------------
    ' Darstellung des Hex-Wertes mind. 2 - Stellig
    '
    '---------------------------------------------------------------------------------------------------------------
    Function HEX2(ByVal Value As Byte) As String
        ' Hex of a Byte has one or two digits, so padding and keeping the last two always gives
        ' two: 10 gives 0A.
        Return Right("00" & Hex(Value), 2)
    End Function
    Function HEX4(ByVal Value As UInt64) As String
        ' Keeps only the last four digits, so larger values are cut, not widened: &H12345 gives
        ' 2345. HEX8 and HEX16 do the same with eight and sixteen digits.
        Return Right("0000" & Hex(Value), 4)
    End Function
    Function HEX8(ByVal Value As UInt64) As String
        Return Right("00000000" & Hex(Value), 8)
    End Function
    Function HEX16(ByVal Value As UInt64) As String
        Return Right("0000000000000000" & Hex(Value), 16)
    End Function
    ''' <summary>
    ''' Takes a signed value. A negative one prints as sixteen two's-complement digits, of which the
    ''' last six remain, so -1 gives FFFFFF.
    ''' </summary>
    Function HEX6(ByVal Value As Int64) As String
        Return Right("000000" & Hex(Value), 6)
    End Function

    ''' <summary>
    ''' Hex and dec put a space after each byte, while chr joins the characters with no separator:
    ''' {1, 255} gives 01 FF with a trailing space in hex. length limits how many leading bytes are
    ''' shown, 0 gives an empty string, and a length above the array size throws. A Nothing array
    ''' gives an empty string.
    ''' </summary>
    Public Function DisplayByteString(ByVal Bytes() As Byte, ByVal Format As eFormat, Optional ByVal length As Integer = -1) As String
        Dim s As String
        Dim x As Integer

        If Not IsNothing(Bytes) Then
            Select Case Format
                Case eFormat.hex
                    x = Bytes.Length - 1
                    If length <> -1 Then
                        x = length - 1
                    End If
                    s = ""
                    For ix = 0 To x
                        s &= Right("0" & Hex(Bytes(ix)), 2) & " "
                    Next
                    Return s

                Case eFormat.dec
                    x = Bytes.Length - 1
                    If length <> -1 Then
                        x = length - 1
                    End If
                    s = ""
                    For ix = 0 To x
                        s &= Bytes(ix) & " "
                    Next
                    Return s

                Case eFormat.chr
                    x = Bytes.Length - 1
                    If length <> -1 Then
                        x = length - 1
                    End If
                    s = ""
                    For ix = 0 To x
                        ' Chr maps byte values above 127 through the current ANSI code page.
                        s &= Chr(Bytes(ix))
                    Next
                    Return s

                Case Else
                    Return ""
            End Select
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' chr text is encoded as UTF-8. For hex and dec, the text is split into space-separated
    ''' tokens, and each token becomes one byte. Any other format gives Nothing.
    ''' </summary>
    Public Function GetByteStringInput(ByVal input As String, ByVal format As eFormat) As Byte()
        Select Case format
            Case eFormat.chr
                Return Encoding.UTF8.GetBytes(input)

            Case eFormat.hex, eFormat.dec
                Dim output() As Byte
                Dim inputarray(-1) As String

                input = Trim(input)
                ' Splits at each space and LTrim drops the spaces that follow, so a run of spaces
                ' counts as one separator; tabs do not split. Empty input still yields one empty
                ' token, which becomes a single 0 byte.
                Do
                    ReDim Preserve inputarray(inputarray.Length)
                    If InStr(input, " ") > 0 Then
                        inputarray(inputarray.Length - 1) = Mid(input, 1, InStr(input, " ") - 1)
                        input = LTrim(Mid(input, InStr(input, " ") + 1))
                    Else
                        inputarray(inputarray.Length - 1) = Mid(input, 1)
                        Exit Do
                    End If
                Loop While input <> ""

                ReDim output(inputarray.Length - 1)
                For ix = 0 To output.Length - 1
                    Try
                        If format = eFormat.hex Then
                            ' Val reads as far as the token is valid and ignores the rest. CByte
                            ' throws for anything outside 0 to 255, and the Catch turns that into
                            ' 0. In hex, 0A ff 1G 100 gives 10, 255, 1, 0.
                            output(ix) = CByte(Val("&H" & inputarray(ix)))
                        Else
                            output(ix) = CByte(Val(inputarray(ix)))
                        End If
                    Catch ex As Exception
                        output(ix) = 0
                    End Try
                Next

                Return output
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Counts running processes with the current process's name, and more than one means another
    ''' instance exists. With bShowMsg True it returns True at once. Otherwise it may first activate
    ''' the first process of that name. With only this process it returns False, the default
    ''' function result.
    ''' </summary>
    Public Function AppPrevInstance(Optional ByVal bShowMsg As Boolean = True, Optional ByVal bAppActivate As Boolean = True) As Boolean
        If System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName).Length > 1 Then
            If bShowMsg Then
                Return True
            End If
            If bAppActivate Then
                AppActivate(System.Diagnostics.Process.GetProcessesByName(System.Diagnostics.Process.GetCurrentProcess.ProcessName)(0).Id)
            End If
            Return True
        End If
    End Function

    ''' <summary>
    ''' Starts the document with the open verb. Any exception from Process.Start, such as a missing
    ''' file or no program for that file type, becomes False.
    ''' </summary>
    Public Function OpenDocument(ByVal DocumentFile As String) As Boolean
        Try
            Dim si As New ProcessStartInfo
            With si
                .FileName = DocumentFile
                .Verb = "open"
            End With
            System.Diagnostics.Process.Start(si)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

End Module
