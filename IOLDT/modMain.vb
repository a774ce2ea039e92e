''' <summary>
''' Starts the program with visual styles and runs the main window until it closes.
''' </summary>
Module modMain
    <STAThread()>
    Sub Main()
        Application.EnableVisualStyles()
        Application.SetCompatibleTextRenderingDefault(False)
        Application.Run(New frmMain)
    End Sub
End Module
