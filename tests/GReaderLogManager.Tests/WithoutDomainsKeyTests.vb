' The reader-log export with no Domains key in [Domain] of GReaderLogManager.ini (as shipped), on the
' fixture's workstation: every domain is exported, and the log and the mail follow.

Partial Public Class GReaderLogManagerTests

    <Fact>
    Public Sub WithoutADomainsKey_EveryDomainIsExported_AndTheLogAndMailFollow()
        Dim ini As New GBasic.GConfig(Path.Combine(_run.Station.Root, "ini", "GReaderLogManager.ini"))
        ini.WriteString("Frequency", "NumberOfDays", "2")
        ini.WriteString("Frequency", "Offset", "-1")
        ini.DeleteKey("Domain", "Domains")
        Try
            ExportEveryDomain()
        Finally
            ini.WriteString("Domain", "Domains", "1")
        End Try
    End Sub

    Private Sub ExportEveryDomain()
        Dim other As New GGReaderLogManager
        Assert.True(other.Init() AndAlso other.CheckIfAllIsOK(), GBasic.GBGlobal.GB.Error.ToString())
        Assert.Null(other.domainsToExtract)
        Assert.Contains(other.GetMessage(GGReaderLogManager.ELabel.EStart), File.ReadAllText(Path.Combine(other.strDirectory, "log.txt")))
        ' A run's folder is stamped to the minute: this CSV goes to a folder of its own, so that the
        ' fixture's run of the same minute keeps its file.
        other.strDirectory = Path.Combine(_run.Station.Root, "EveryDomain")
        Directory.CreateDirectory(other.strDirectory)
        Dim csv As String = ""
        Assert.True(other.MakeFileCSV(csv))
        ' The header and the three rows of the window, the one of domain 2 among them.
        Dim lines As String() = File.ReadAllLines(csv)
        Assert.Equal(4, lines.Length)
        Assert.Contains(lines, Function(l) l.Contains("3-0087654321"))
        Dim folder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim mails As Func(Of Integer) = Function() Directory.GetFiles(folder).Count(Function(f) File.ReadAllText(f).Contains(_run.MailTo))
        Dim before As Integer = mails()
        Assert.True(GUI.GGUI.SendToEMail(other.InitMailParam(csv)), GBasic.GBGlobal.GB.Error.ToString())
        For i As Integer = 1 To 50
            If mails() > before Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.Equal(before + 1, mails())
    End Sub
End Class
