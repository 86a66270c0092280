Imports Xunit

Public Class StartTests
    ''' <summary>
    ''' Every launcher this class starts is kept here, so the Finally block can kill any that are
    ''' still running.
    ''' </summary>
    Private ReadOnly launchers As New List(Of Process)

    ''' <summary>Runs LTVStart.exe under mono with HOME at home, as a user starts it.</summary>
    Private Function StartLauncher(home As String, redirect As Boolean) As Process
        Dim psi As New ProcessStartInfo("mono", "LTVStart.exe one two") With {
            .WorkingDirectory = AppDomain.CurrentDomain.BaseDirectory,
            .UseShellExecute = False,
            .RedirectStandardOutput = redirect}
        ' On mono, local application data is XDG_DATA_HOME, or else HOME/.local/share. Removing
        ' XDG_DATA_HOME and pointing HOME at a fresh folder therefore puts the viewer's copy at
        ' homePath.
        psi.EnvironmentVariables("HOME") = home
        psi.EnvironmentVariables.Remove("XDG_DATA_HOME")
        launchers.Add(Process.Start(psi))
        Return launchers.Last()
    End Function

    ''' <summary>The viewers started from this home's copy, found by their command lines.</summary>
    Private Shared Function Viewers(home As String) As Process()
        Return Process.GetProcesses().Where(
            Function(p)
                Try
                    ' A process counts as a viewer when its /proc command line contains home.
                    ' Processes that exit or cannot be read throw, and are skipped.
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
            Dim first = StartLauncher(home, True)
            Dim line = first.StandardOutput.ReadLineAsync()
            Assert.True(line.Wait(60000), "the viewer did not start")
            ' The viewer writes its own command line to standard output, so the launcher must pass
            ' its own arguments after /ST.
            Assert.Equal("/ST one two", line.Result)
            Assert.True(first.WaitForExit(30000))
            Assert.True(IO.File.Exists(IO.Path.Combine(homePath, "LiveTrimViewer.exe")))
            Assert.True(IO.File.Exists(IO.Path.Combine(homePath, "readme.txt")))

            ' The second run must exit with 0 and leave only one viewer running from this home.
            Dim second = StartLauncher(home, False)
            Assert.True(second.WaitForExit(30000))
            Assert.Equal(0, second.ExitCode)
            Assert.Single(Viewers(home))
        Finally
            For Each started In launchers.Where(Function(p) Not p.HasExited).Concat(Viewers(home))
                started.Kill()
                started.WaitForExit()
            Next
            If IO.Directory.Exists(home) Then IO.Directory.Delete(home, True)
        End Try
    End Sub
End Class
