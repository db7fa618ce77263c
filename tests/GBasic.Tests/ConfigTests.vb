' GConfig: ini files as Windows' profile functions read and write them.
Public Class ConfigTests
    <Fact>
    Public Sub WritesReadsBackAndKeepsOtherLines()
        Dim file As String = Path.Combine(Path.GetTempPath(), "gbcfg" & Guid.NewGuid().ToString("N") & ".ini")
        IO.File.WriteAllLines(file, {"; comment", "[Database]", "Message=GMData.mdb"})
        Try
            Dim cfg As New GConfig(file)
            ' Writes into the existing [Database] section even though the case differs. Param does
            ' not exist yet.
            Assert.True(cfg.WriteString("database", "Language", "English"))
            Assert.True(cfg.WriteInteger("Param", "Count", 3S))
            Dim text As String = Nothing
            ' A fresh instance reads the file again, and section and key names match regardless of
            ' case.
            Assert.True(New GConfig(file).ReadString("DATABASE", "language", "French", text))
            Assert.Equal("English", text)
            Dim count As Short
            Assert.True(cfg.ReadInteger("Param", "Count", 0S, count))
            Assert.Equal(3S, count)
            Assert.True(cfg.ReadString("Database", "Message", "", text))
            Assert.Equal("GMData.mdb", text)
            ' The comment line before the first section must survive both writes.
            Assert.StartsWith("; comment", IO.File.ReadAllText(file))
        Finally
            IO.File.Delete(file)
        End Try
    End Sub

    <Fact>
    Public Sub MissingKeyGivesDefaultAndFalse()
        ' The file is never created.
        Dim cfg As New GConfig(Path.Combine(Path.GetTempPath(), "gbcfg-missing" & Guid.NewGuid().ToString("N") & ".ini"))
        Dim text As String = "old"
        ' A missing key returns False and still overwrites the output with the default.
        Assert.False(cfg.ReadString("Database", "Message", "none", text))
        Assert.Equal("none", text)
        Dim flag As Boolean = True
        ' The same applies to ReadBoolean: True is replaced by the default False.
        Assert.False(cfg.ReadBoolean("Param", "Log", False, flag))
        Assert.False(flag)
    End Sub
End Class
