' Stand-in for the product's viewer, LiveTrimViewer.exe, which is another program and not here: a
' plain window titled "LiveTrimViewer " and its command line, which it also writes to standard
' output once the window is shown.
Module LiveTrimViewer
    Sub Main()
        Dim frmViewer As New Form With {.Text = "LiveTrimViewer " & Command()}
        AddHandler frmViewer.Shown, Sub() Console.WriteLine(Command())
        Application.Run(frmViewer)
    End Sub
End Module
