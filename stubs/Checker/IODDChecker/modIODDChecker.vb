'---------------------------------------------------------------------------------------------------------------
' Stand-in for the IODD checker (IODDChecker.exe in Checker\Checker IODD V1.1 and Checker IODD V1.0.1) that
' clsChecker runs (stubs/Checker): it checks that the IODD is well-formed XML and that its stamp crc holds
' (clsCRC's rule), and prints each finding as "<file> line L column C : error : <text>" below a row of '='.
' -crc checks the stamp alone; the other options of clsChecker (-w, -s, -p, -xe, -xp) change nothing here.
'---------------------------------------------------------------------------------------------------------------
Imports IOLDT_C

Module modIODDChecker
    Private Errors As Integer = 0

    Private Sub Report(ByVal File As String, ByVal Line As Integer, ByVal Column As Integer, ByVal Text As String)
        Console.WriteLine(File & " line " & Line & " column " & Column & " : error : " & Text)
        Errors += 1
    End Sub

    Function Main(ByVal Args() As String) As Integer
        Dim File As String = Args.FirstOrDefault(Function(a) Not a.StartsWith("-"))
        Console.WriteLine("IODD checker (stand-in): " & File)
        Console.WriteLine(New String("="c, 60))
        If IsNothing(File) OrElse Not IO.File.Exists(File) Then
            Console.WriteLine(File & " : error : file not found")
            Return 1
        End If
        Dim Bytes() As Byte = IO.File.ReadAllBytes(File)
        If Not Args.Contains("-crc") Then
            Try
                Using R As Xml.XmlReader = Xml.XmlReader.Create(New IO.MemoryStream(Bytes))
                    While R.Read()
                    End While
                End Using
            Catch ex As Xml.XmlException
                Report(File, ex.LineNumber, ex.LinePosition, ex.Message)
            End Try
        End If
        Dim Crc As UInt32
        If New clsCRC().CheckCRC(Bytes, Crc) = clsErr.Code.CRCError Then
            Dim Text As String = System.Text.Encoding.UTF8.GetString(Bytes)
            Dim Before As String = Text.Substring(0, Math.Max(Text.IndexOf("<Stamp"), 0))
            Report(File, Before.Count(Function(c) c = vbLf) + 1, Before.Length - Before.LastIndexOf(vbLf),
                   "the stamp crc does not hold: the file gives " & Crc)
        End If
        Console.WriteLine(Errors & " error(s), 0 warning(s)")
        Return Errors
    End Function
End Module
