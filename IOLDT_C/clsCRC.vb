Imports System.Text

'---------------------------------------------------------------------------------------------------------------
' Stamp-CRC einer IODD bzw. eines ExternalTextDocuments
'
' CRC-32 (Polynom &HEDB88320, wie zlib) über die Rohdaten der Datei, wobei der Wert des crc-Attributs
' im Stamp-Element ausgelassen wird (crc=""). Eine Datei ohne Stamp-crc wird nicht geprüft.
'---------------------------------------------------------------------------------------------------------------
Public Class clsCRC
    Private Shared ReadOnly Table As UInt32() = MakeTable()

    Private Shared Function MakeTable() As UInt32()
        Dim t(255) As UInt32
        For n As UInt32 = 0 To 255
            Dim c As UInt32 = n
            For k As Integer = 0 To 7
                If (c And 1UI) <> 0 Then c = &HEDB88320UI Xor (c >> 1) Else c = c >> 1
            Next
            t(n) = c
        Next
        Return t
    End Function

    Public Function CRC32(ByVal Bytes As Byte(), ByVal Start As Integer, ByVal Count As Integer, Optional ByVal Crc As UInt32 = 0) As UInt32
        Dim c As UInt32 = Crc Xor &HFFFFFFFFUI
        For i As Integer = Start To Start + Count - 1
            c = Table((c Xor Bytes(i)) And &HFFUI) Xor (c >> 8)
        Next
        Return c Xor &HFFFFFFFFUI
    End Function

    ''' <summary>
    ''' Checks Bytes against the crc of its Stamp element and gives that crc back in Crc
    ''' (0 when the file has no Stamp crc).
    ''' </summary>
    Public Function CheckCRC(ByVal Bytes As Byte(), ByRef Crc As UInt32) As clsErr.Code
        Crc = 0
        If IsNothing(Bytes) Then Return clsErr.Code.FileNotFound
        Dim s As String = Encoding.ASCII.GetString(Bytes)
        Dim st As Integer = s.IndexOf("<Stamp", StringComparison.Ordinal)
        If st < 0 Then Return clsErr.Code.NoError
        Dim a As Integer = s.IndexOf("crc=", st, StringComparison.Ordinal)
        Dim e As Integer = s.IndexOf(">", st, StringComparison.Ordinal)
        If a < 0 Or (e >= 0 And a > e) Then Return clsErr.Code.NoError
        Dim q As Char = s(a + 4)
        Dim v0 As Integer = a + 5
        Dim v1 As Integer = s.IndexOf(q, v0)
        If v1 < 0 Then Return clsErr.Code.CRCError
        Dim Stamp As UInt32
        If Not UInt32.TryParse(s.Substring(v0, v1 - v0), Stamp) Then Return clsErr.Code.CRCError
        Crc = CRC32(Bytes, v1, Bytes.Length - v1, CRC32(Bytes, 0, v0))
        If Crc <> Stamp Then Return clsErr.Code.CRCError
        Return clsErr.Code.NoError
    End Function
End Class
