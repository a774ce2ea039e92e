Imports System
Imports System.Diagnostics
Imports System.Threading

''' <summary>
''' One long-lived cmd process receives commands on stdin. Two threads collect stdout and stderr
''' into TextToAdd, which the caller polls and clears.
''' </summary>
Public Class clsShell
    'Diese Klasse öffnet eine Shell und gibt die antwort entgegen
    'Revision: 22.12.09
    Private m_Process As Process
    Private m_OutputThread As Thread
    Private m_ErrorThread As Thread
    Public TextToAdd As String

    Private FirstLine As Boolean = False

    Sub New()
        m_Process = New Process()
        With m_Process.StartInfo
            .FileName = "cmd"
            .Arguments = ""
            .UseShellExecute = False
            .CreateNoWindow = True
            .RedirectStandardOutput = True
            .RedirectStandardError = True
            .RedirectStandardInput = True
        End With
        Dim threadDelegate As ThreadStart
        ' The redirected streams exist only after Start, so the reader threads are started
        ' afterwards.
        m_Process.Start()

        threadDelegate = New ThreadStart(AddressOf StreamOutput)
        m_OutputThread = New Thread(threadDelegate)
        m_OutputThread.Start()

        threadDelegate = New ThreadStart(AddressOf StreamError)
        m_ErrorThread = New Thread(threadDelegate)
        m_ErrorThread.Start()

    End Sub

    Public Sub close()
        m_Process.Close()
        m_OutputThread.Abort()
        m_ErrorThread.Abort()
        MyBase.Finalize()
    End Sub

    Public Sub Command(ByVal cmd As String)
        ' Lines before the first one containing a row of '=' are dropped. This hides cmd's echo of
        ' chcp and of the command. The flag is set before the command is sent, so a fast reply's
        ' separator line is not missed.
        FirstLine = True
        StreamInput(cmd)
    End Sub

    Private Sub StreamInput(ByVal strText As String)
        ' Sent before every command to set the code page.
        m_Process.StandardInput.WriteLine("chcp 1252") 'umstellung auf deutschsprache für Text übergeben
        m_Process.StandardInput.WriteLine(strText)  'cmd befehl
        m_Process.StandardInput.Flush()
    End Sub
    Private Sub StreamError()
        Dim er As String = m_Process.StandardError.ReadLine()
        Try
            ' Length is never negative, so the loop ends only through the Catch: at end of stream
            ' or when the thread is aborted.
            While er.Length >= 0
                If er.Length <> 0 Then
                    AddText(er)
                End If
                er = m_Process.StandardError.ReadLine()
            End While
        Catch
            AddText("cmd wurde beendet!")
        End Try
    End Sub

    Private Sub StreamOutput()
        Dim s As String = m_Process.StandardOutput.ReadLine()
        Try
            While s.Length >= 0
                If s.Length <> 0 Then
                    AddText(s)
                End If
                s = m_Process.StandardOutput.ReadLine()
            End While
        Catch
            AddText("cmd wurde beendet!")
        End Try
    End Sub
    ''' <summary>
    ''' Called from both reader threads; the shell itself is the lock that the caller takes too.
    ''' </summary>
    Private Sub AddText(ByVal strText As String)
        SyncLock Me
            If FirstLine Then
                If InStr(strText, "===================") > 0 Then
                    FirstLine = False
                    TextToAdd = TextToAdd & strText & vbCrLf
                End If
            Else
                TextToAdd = TextToAdd & strText & vbCrLf
            End If
        End SyncLock
    End Sub
End Class
