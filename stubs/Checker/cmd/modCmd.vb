'---------------------------------------------------------------------------------------------------------------
' Stand-in for the Windows command interpreter (cmd) that clsShell starts (stubs/Checker): it reads command
' lines from its input and runs each program with its arguments, the program writing to cmd's own output.
' "chcp" only answers; a program path may use backslashes. Built as bin/Checker/cmd.exe, found on PATH.
'---------------------------------------------------------------------------------------------------------------
Module modCmd
    Sub Main()
        Dim Line As String = Console.ReadLine()
        While Not IsNothing(Line)
            RunLine(Line.Trim)
            Line = Console.ReadLine()
        End While
    End Sub

    ' The program is the first word or the first quoted text; the rest are its arguments.
    Private Sub RunLine(ByVal Line As String)
        If Line = "" Then Return
        Dim Quoted As Boolean = Line.StartsWith("""")
        Dim e As Integer = If(Quoted, Line.IndexOf(""""c, 1), Line.IndexOf(" "c))
        If e < 0 Then e = Line.Length
        Dim Program As String = If(Quoted, Line.Substring(1, e - 1), Line.Substring(0, e))
        Dim Arguments As String = Line.Substring(Math.Min(e + 1, Line.Length)).Trim
        Select Case LCase(Program)
            Case "chcp"
                Console.WriteLine("Active code page: " & Arguments)
            Case "exit"
                End
            Case Else
                Try
                    Dim Start As New ProcessStartInfo(Program.Replace("\"c, IO.Path.DirectorySeparatorChar), Arguments) With {.UseShellExecute = False}
                    Process.Start(Start).WaitForExit()
                Catch ex As ComponentModel.Win32Exception
                    Console.Error.WriteLine("'" & Program & "' is not recognized as an internal or external command, operable program or batch file.")
                End Try
        End Select
    End Sub
End Module
