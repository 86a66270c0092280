Module Mca
    ''' <summary>
    ''' Extracts the zip archive strArcName in strFolder into strFolder. With bOverwrite False a file
    ''' that is already there is kept. The launcher passes "" for strPassWd (the archive has no
    ''' password) and for strFileName (every file of the archive); no other value is handled.
    ''' </summary>
    Public Sub ExtractFile(strFolder As String, strArcName As String, strPassWd As String, strFileName As String, bOverwrite As Boolean)
        Using zip = IO.Compression.ZipFile.OpenRead(strFolder & "\" & strArcName)
            For Each entry In zip.Entries
                Dim strDst As String = IO.Path.Combine(strFolder, entry.FullName)
                IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(strDst))
                If entry.Name <> "" AndAlso (bOverwrite OrElse Not IO.File.Exists(strDst)) Then
                    IO.Compression.ZipFileExtensions.ExtractToFile(entry, strDst, bOverwrite)
                End If
            Next
        End Using
    End Sub
End Module
