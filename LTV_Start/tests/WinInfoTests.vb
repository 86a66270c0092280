Imports Xunit

Public Class WinInfoTests
    <Fact>
    Public Sub ShowForegroundSkipsTheExceptedProcessAndUnmatchedTitles()
        Dim title = "LiveTrimViewer " & Guid.NewGuid().ToString("N")
        ' Substring(15) drops the 15-character "LiveTrimViewer " prefix, so the viewer's title,
        ' which is that prefix plus its arguments, equals title.
        Dim psi As New ProcessStartInfo("mono", """" & IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LiveTrimViewer", "LiveTrimViewer.exe") & """ " & title.Substring(15)) With {
            .UseShellExecute = False,
            .RedirectStandardOutput = True}
        Using viewer = Process.Start(psi)
            Try
                ' The viewer writes this line only once its window is shown, so the window exists
                ' before the searches below.
                Assert.True(viewer.StandardOutput.ReadLineAsync().Wait(60000), "the viewer did not start")

                Assert.Equal(1, WinInfo.ShowForeground(title, 1, Process.GetCurrentProcess().Id))
                ' Excepting the viewer's own process, or adding a character to the prefix, finds
                ' no window.
                Assert.Equal(0, WinInfo.ShowForeground(title, 1, viewer.Id))
                Assert.Equal(0, WinInfo.ShowForeground(title & "x", 1, 0))
            Finally
                viewer.Kill()
            End Try
        End Using
    End Sub
End Class
