Imports GUISetupWSDTA

Public Class GLogFileTests

    <Fact>
    Public Sub LogAppendsAndResetStartsAnew()
        Dim dir = Path.Combine(Path.GetTempPath(), "GLogFileTests", "Log")
        Dim log As New GLogFile(dir, "t.log")
        ' Reset runs first, so lines left by an earlier run cannot break the first check; each Log
        ' call appends one line.
        log.Reset()
        log.Log("a")
        log.Log("b")
        Assert.Equal({"a", "b"}, File.ReadAllLines(Path.Combine(dir, "t.log")))
        log.Reset()
        log.Log("c")
        Assert.Equal({"c"}, File.ReadAllLines(Path.Combine(dir, "t.log")))
        ' Removes the parent GLogFileTests folder, not only Log.
        Directory.Delete(Path.GetDirectoryName(dir), True)
    End Sub

End Class
