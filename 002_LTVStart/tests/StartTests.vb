Imports Xunit

Public Class StartTests
    ''' <summary>Runs LTVStart.exe under mono with HOME at home, as a user starts it.</summary>
    Private Shared Function StartLauncher(home As String, redirect As Boolean) As Process
        Dim psi As New ProcessStartInfo("mono", "LTVStart.exe one two") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
            .UseShellExecute = False,
            .RedirectStandardOutput = redirect}
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        Return Process.Start(psi)
    End Function

    ''' <summary>The viewers started from this home's copy, found by their command lines.</summary>
    Private Shared Function Viewers(home As String) As Process()
        Return Process.GetProcesses().Where(
            Function(p)
                Try
                    Return IO.File.ReadAllText("/proc/" & p.Id & "/cmdline").Contains(home)
                Catch
                    Return False
                End Try
            End Function).ToArray()
    End Function

    <Fact>
    Public Sub FirstStartCopiesAndStartsTheViewerAndSecondStartBringsItForward()
        Dim home = IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())
        Dim homePath = IO.Path.Combine(home, ".local", "share", "LTV", "LiveTrimViewer")
        Try
            Using first = StartLauncher(home, True)
                Dim line = first.StandardOutput.ReadLineAsync()
                Assert.True(line.Wait(60000), "the viewer did not start")
                Assert.Equal("/ST one two", line.Result)
                Assert.True(first.WaitForExit(30000))
            End Using
            Assert.True(IO.File.Exists(IO.Path.Combine(homePath, "LiveTrimViewer.exe")))
            Assert.True(IO.File.Exists(IO.Path.Combine(homePath, "readme.txt")))

            Using second = StartLauncher(home, False)
                Assert.True(second.WaitForExit(30000))
                Assert.Equal(0, second.ExitCode)
            End Using
            Assert.Single(Viewers(home))
        Finally
            For Each viewer In Viewers(home)
                viewer.Kill()
                viewer.WaitForExit()
            Next
            IO.Directory.Delete(home, True)
        End Try
    End Sub
End Class
