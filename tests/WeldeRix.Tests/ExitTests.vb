Imports System.Diagnostics
Imports Xunit

''' <summary>Exit and Cancel end the program's process, so each runs in a child process.</summary>
Public Class ExitTests

    Private Shared Function RunChild(job As String) As Integer
        Start()
        ' Starts this same test executable under mono with the job name as its only argument,
        ' which ChildProcess.Main switches on. The child reports through its exit code: 0 when its
        ' UI loop ended, 3 when it was still running.
        Dim child = Process.Start(New ProcessStartInfo("mono", $"""{IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "WeldeRix.Tests.exe")}"" {job}") With {.UseShellExecute = False})
        Assert.True(child.WaitForExit(90000), job & " did not end")
        Return child.ExitCode
    End Function

    <Fact>
    Public Sub ExitSignsTheUserOutAndEndsTheProcess()
        Start()
        DbPut($"users/{User}/LoggedIn", "1")
        ' The flag is set to 1 first so that only the child's Exit can bring it to 0. Any exit
        ' code but 3 passes.
        Assert.NotEqual(3, RunChild("exit"))
        Assert.Equal(0, Db($"users/{User}/LoggedIn").ToObject(Of Integer)())
    End Sub

    <Fact>
    Public Sub CancelOnTheLoginWindowEndsTheProgram()
        Assert.Equal(0, RunChild("cancel"))
    End Sub
End Class
