Imports System.Diagnostics
Imports System.Drawing
Imports GuiKDReader

Partial Public Class GuiKDReaderTests

    ''' <summary>
    ''' PrintScreen's job (frmShow.PrintPermission): the report of the card's permissions printed with
    ''' GGUI.PrintText on the default printer, which .ci/services makes CUPS's PDF printer writing into
    ''' /tmp/enterprise-print.
    ''' </summary>
    <Fact>
    Public Sub ShownPermissionsArePrintedOnTheDefaultPrinter()
        Const folder As String = "/tmp/enterprise-print"
        Dim before As New HashSet(Of String)(If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf"), {}))
        Dim report As New ReportBuilder(Path.Combine("DesignReport", "GuiKDReader", "GuiKDReaderReport.txt"))
        ' CUPS lays the printer's PPD, which Mono reads and keeps, in TMPDIR: here the site's folder, which the fixture removes.
        Environment.SetEnvironmentVariable("TMPDIR", _fixture.Root)
        Try
            GUI.GGUI.PrintText(report.MakeReport(_fixture.Card, Read.ReadPermissions(_fixture.Card)), New Font(FontFamily.GenericSansSerif, 10), Nothing, False)
        Finally
            Environment.SetEnvironmentVariable("TMPDIR", Nothing)
        End Try
        Dim card As String = "Card " & _fixture.Card.Descriptor.ToStringWithLuhnNumber()
        For i As Integer = 1 To 60
            For Each pdf As String In If(Directory.Exists(folder), Directory.GetFiles(folder, "*.pdf"), {})
                If before.Contains(pdf) Then Continue For
                Dim text As String
                Using pdftotext As Process = Process.Start(New ProcessStartInfo("pdftotext", """" & pdf & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
                    text = pdftotext.StandardOutput.ReadToEnd()
                    pdftotext.WaitForExit()
                End Using
                If text.Contains(card) Then
                    File.Delete(pdf)
                    Assert.Contains("Adult Day" & vbLf & "Ski area" & vbLf & "0.13", text)
                    Return
                End If
            Next
            Threading.Thread.Sleep(500)
        Next
        Assert.Fail("no PDF of " & card & " in " & folder)
    End Sub
End Class
