' Stand-in for the Windows Script Runtime's Scripting.FileSystemObject, a COM class that is not
' here: only CopyFolder, the one member that frmMain calls, done with the Visual Basic runtime.
<Runtime.InteropServices.ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject
    ''' <summary>Copies the folder source with all it holds to destination.</summary>
    Public Sub CopyFolder(source As String, destination As String, overwrite As Boolean)
        FileIO.FileSystem.CopyDirectory(source, destination, overwrite)
    End Sub
End Class
