' GGBasic's file helpers: a file pattern fits the names whatever their letter case, as on Windows.
Public Class FilePatternTests
    <Fact>
    Public Sub CopyFilesInDirectoryTakesTheFilesOfThePatternWhateverTheirCase()
        Dim root As String = Path.Combine(Path.GetTempPath(), "gbasicpattern" & Guid.NewGuid().ToString("N"))
        Try
            Directory.CreateDirectory(Path.Combine(root, "DB"))
            ' Two names that fit *.mdb in different letter cases, and one name of another
            ' extension that must stay behind.
            For Each name As String In {"GData.MDB", "gsafe.mdb", "GData.ini"}
                File.WriteAllText(Path.Combine(root, "DB", name), "")
            Next
            ' The destination folder New is not created here; the files found in it afterwards
            ' show that CopyFilesInDirectory makes it.
            Assert.True(GBGlobal.GB.CopyFilesInDirectory(root & "\DB", root & "\New", "*.mdb"))
            Assert.True(File.Exists(Path.Combine(root, "New", "GData.MDB")) AndAlso File.Exists(Path.Combine(root, "New", "gsafe.mdb")))
            ' The .ini file does not fit the pattern, so it is not copied.
            Assert.False(File.Exists(Path.Combine(root, "New", "GData.ini")))
        Finally
            Directory.Delete(root, True)
        End Try
    End Sub
End Class
