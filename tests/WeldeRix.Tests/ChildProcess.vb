''' <summary>
''' Runs one of the program's ending jobs in a process of its own, for ExitTests: Exit ends the process
''' that runs it. Exit code 0: the UI's message loop ended; 3: the program was still running.
''' </summary>
Public Module ChildProcess
    Public Sub Main(args As String())
        If args.Length = 0 Then Return
        Select Case args(0)
            Case "exit"
                Dim f = SignedIn()
                UiPost(Sub() f.ExitToolStripMenuItem.PerformClick())
            Case "cancel"
                Start()
                Ui(Sub() Login().Show())
                UiPost(Sub() Login().Cancel.PerformClick())
        End Select
        Environment.Exit(If(UiEnded(30), 0, 3))
    End Sub
End Module
