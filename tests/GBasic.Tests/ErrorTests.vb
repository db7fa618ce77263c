' GError: the message line that the parts show and log.
Public Class ErrorTests
    <Fact>
    Public Sub ToStringGivesMessageInfoSystemNumberClassAndMethod()
        Dim e As New GError
        e.InitWithString("Cannot save", GDeclaration.EErrorLevel.ELError, "GMClient", "AddNew", "C001", "disk full", 5)
        ' The expected text shows how ToString lays out the values given to InitWithString: the
        ' message, the code in angle brackets, the detail, the number in parentheses, then the
        ' class and the method, each in angle brackets.
        Assert.Equal("Cannot save <C001> disk full (5) <GMClient> <AddNew>", e.ToString())
        ' Init with no message text builds the message from its two numbers joined by a dot, so 27
        ' and 3 give "27.3". The following assertions check this in both ToString and
        ' message.Message.
        e.Init(Nothing, 27, 3, GDeclaration.EErrorLevel.Critical, "GMOrder", "Find")
        Assert.Equal("27.3 <GMOrder> <Find>", e.ToString())
        Assert.Equal("27.3", e.message.Message)
    End Sub

    ''' <summary>The log goes to the Log folder of GLocalPath: here a folder of the test's own, removed at its end.</summary>
    <Fact>
    Public Sub InitWithStringAndLogWritesTheLine()
        Dim local As String = Path.Combine(Path.GetTempPath(), "gbasiclog" & Guid.NewGuid().ToString("N"))
        ' GLocalPath is set under the .Default user hive and pointed at the temporary folder
        ' above, so the log's Log folder lands inside that folder.
        Dim general As String = ".Default\Software\IXNOREL\GENERAL"
        Microsoft.Win32.Registry.Users.CreateSubKey(general).SetValue("GLocalPath", local)
        Try
            Dim log As New GLogFile
            ' The log file is opened under GError's own LogFileName, so GetFilePath below names
            ' the file that InitWithStringAndLog writes to.
            log.Init(GError.LogFileName)
            Dim e As New GError
            ' A fresh marker makes the Contains check match only the line written by this call.
            Dim marker As String = Guid.NewGuid().ToString("N")
            e.InitWithStringAndLog(GBasicCS.TraceLevel.Error, "Read failed " & marker, "Reader", "Init", "COM1", "")
            ' The logged line starts with the trace level's name, and the code argument COM1 comes
            ' before the class and the method. The empty detail argument adds nothing between
            ' them.
            Assert.Contains("Error Read failed " & marker & " <COM1> <Reader> <Init>", IO.File.ReadAllText(log.GetFilePath))
        Finally
            ' DeleteValue with False does not throw when the value is already gone, so this
            ' cleanup still works if the setup stopped early.
            Microsoft.Win32.Registry.Users.CreateSubKey(general).DeleteValue("GLocalPath", False)
            If Directory.Exists(local) Then Directory.Delete(local, True)
        End Try
    End Sub
End Class
