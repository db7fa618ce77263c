' The reader-log export on the example's workstation (examples/GReaderLogManager/Workstation.vb):
' reader-log rows of three days and two domains, the ini set to the two days before today and
' domain 1; the mail goes to the local SMTP server of .ci/services (MAIL_FOLDER/new).

''' <summary>Init, the checks and MakeFileCSV run once, as GGlobal.main runs them.</summary>
Public Class ReaderLogFixture
    Implements IDisposable

    ''' <summary>
    ''' A unique recipient lets the mail test pick this run's message out of a shared mail folder.
    ''' </summary>
    Public ReadOnly MailTo As String = "office" & Guid.NewGuid().ToString("N").Substring(0, 8) & "@ski.example"
    ''' <summary>
    ''' The workstation is set up at field initialisation, before the constructor's Init reads it.
    ''' </summary>
    Public ReadOnly Station As New GReaderLogManagerExample.Workstation(Path.Combine(Path.GetTempPath(), "readerlogtest" & Guid.NewGuid().ToString("N").Substring(0, 8)), "1", 2, -1, MailTo, "gates@ski.example")
    Public ReadOnly RLM As New GGReaderLogManager
    ''' <summary>
    ''' Passed by reference to MakeFileCSV, which sets it to the path of the CSV it writes.
    ''' </summary>
    Public CsvFile As String = ""
    Public ReadOnly Made As Boolean

    Public Sub New()
        ' AndAlso runs the checks only after a successful Init.
        Assert.True(RLM.Init() AndAlso RLM.CheckIfAllIsOK(), GBasic.GBGlobal.GB.Error.ToString())
        ' Kept rather than asserted, so a failed export fails only the tests that use the CSV.
        Made = RLM.MakeFileCSV(CsvFile)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Station.Dispose()
        Directory.Delete(Station.Root, True)
    End Sub
End Class

Public Class GReaderLogManagerTests
    Implements IClassFixture(Of ReaderLogFixture)

    Private ReadOnly _run As ReaderLogFixture

    Public Sub New(ByVal run As ReaderLogFixture)
        _run = run
    End Sub

    <Fact>
    Public Sub WindowEndsOffsetDaysFromTodayAndHoldsNumberOfDays()
        ' Start is midnight two days ago and the end is one second before today, so the window
        ' holds two whole days.
        Assert.Equal(Today.AddDays(-2), _run.RLM.StartDate)
        Assert.Equal(Today.AddSeconds(-1), _run.RLM.EndDate)
        ' One day or less: the end day alone; a positive offset ends the window today.
        Dim ini As New GBasic.GConfig(Path.Combine(_run.Station.Root, "ini", "GReaderLogManager.ini"))
        ini.WriteString("Frequency", "NumberOfDays", "0")
        ini.WriteString("Frequency", "Offset", "3")
        Dim other As New GGReaderLogManager
        Assert.True(other.Init())
        Assert.Equal(Today, other.StartDate)
        ' With zero days and offset 3, the window is today alone: 00:00:00 to 23:59:59.
        Assert.Equal(Today.AddDays(1).AddSeconds(-1), other.EndDate)
    End Sub

    <Fact>
    Public Sub RowOfAnotherDomainIsRejectedAndLogged()
        Assert.True(_run.Made)
        Dim lines As String() = File.ReadAllLines(_run.CsvFile)
        ' The header plus two rows: the window holds three rows, and the one of domain 2 is
        ' rejected.
        Assert.Equal(3, lines.Length)
        Assert.DoesNotContain(lines, Function(l) l.Contains("3-0087654321"))
        Assert.Contains("1.263-0087654321, 1.273-34-17-2", File.ReadAllText(Path.Combine(_run.RLM.strDirectory, "log.txt")))
    End Sub

    <Fact>
    Public Sub CsvRowHoldsLabelsQuotedTextsAndDates()
        Dim lines As String() = File.ReadAllLines(_run.CsvFile, Text.Encoding.UTF8)
        Assert.Equal("""1.9"";""1.10"";""1.11"";""1.12"";""1.13"";""1.14"";""1.15"";""1.16"";""1.17"";""1.18"";""1.19"";""1.20""", lines(0))
        ' Texts are quoted and dates are not; the first date is forced to dd/MM/yyyy, and the last
        ' follows the current culture's short date.
        Assert.Equal("""Main gate"";" & Today.AddDays(-1).ToString("dd\/MM\/yyyy") & " 14:45:00;""North valley"";""Ski area"";""3-0012345680"";""3-34-18-9"";""Adult"";""Day"";""1.21"";""1.21"";" & Today.AddDays(-1).ToShortDateString() & ";", lines(2))
    End Sub

    <Fact>
    Public Sub MailGoesToTheIniRecipientsWithTheCsv()
        Assert.True(GUI.GGUI.SendToEMail(_run.RLM.InitMailParam(_run.CsvFile)), GBasic.GBGlobal.GB.Error.ToString())
        Dim folder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim saved As String = Nothing
        ' Delivery is asynchronous, so the folder is polled for up to 50 times 100 ms.
        For i As Integer = 1 To 50
            saved = Directory.GetFiles(folder).Select(Function(f) File.ReadAllText(f)).FirstOrDefault(Function(t) t.Contains(_run.MailTo))
            If saved IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        ' Both recipients from the ini appear in the message's envelope.
        Assert.Contains("X-RcptTo: " & _run.MailTo & ", gates@ski.example", saved)
        Assert.Contains("filename=result.csv", saved)
    End Sub
End Class
