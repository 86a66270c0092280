Imports Xunit

Public Class McaTests
    <Fact>
    Public Sub ExtractFileKeepsAnExistingFileWhenTheFlagIsFalse()
        Dim folder = IO.Directory.CreateDirectory(IO.Path.Combine(IO.Path.GetTempPath(), IO.Path.GetRandomFileName())).FullName
        ' Parent of src/img is src, so the archive holds a.txt at its root and b.txt under img.
        Dim source = IO.Directory.CreateDirectory(IO.Path.Combine(folder, "src", "img")).Parent.FullName
        IO.File.WriteAllText(IO.Path.Combine(source, "a.txt"), "archived")
        IO.File.WriteAllText(IO.Path.Combine(source, "img", "b.txt"), "archived")
        IO.Compression.ZipFile.CreateFromDirectory(source, IO.Path.Combine(folder, "Ltv.mca"))
        ' The archive sits in the same folder it is extracted into, and a.txt already exists there
        ' with different text.
        IO.File.WriteAllText(IO.Path.Combine(folder, "a.txt"), "kept")

        Mca.ExtractFile(folder, "Ltv.mca", "", "", False)

        Assert.Equal("kept", IO.File.ReadAllText(IO.Path.Combine(folder, "a.txt")))
        ' b.txt had no existing copy, so it is extracted, and its img folder is created first.
        Assert.Equal("archived", IO.File.ReadAllText(IO.Path.Combine(folder, "img", "b.txt")))
        IO.Directory.Delete(folder, True)
    End Sub
End Class
