' GUI's jobs: GReportDoc's settings reaching the report (the stand-in writes them to the PDF file),
' the field checks, a grid filled from a query (an Access DSN is an SQLite file), and mail to the
' local SMTP server of .ci/services (SMTP_PORT, default 2525; it saves to MAIL_FOLDER/new).
Public Class GUITests
    Implements IDisposable

    ''' <summary>
    ''' Folder for each test; its name also prefixes both DSN names, so each test instance gets its
    ''' own pair of DSNs.
    ''' </summary>
    Private ReadOnly _folder As String = Path.Combine(Path.GetTempPath(), "guitest" & Guid.NewGuid().ToString("N").Substring(0, 8))

    Public Sub New()
        Directory.CreateDirectory(_folder)
        ' Two DSNs for ConnectReadsTheDsn: an Access one on Data.mdb in the folder, and a SQL
        ' Server one naming the Accounting database.
        GBasic.GDsn.MakeDsnAccess(DsnName("Access"), Path.Combine(_folder, "Data.mdb")).Save(False)
        GBasic.GDsn.MakeDsnSQLServer(DsnName("Server"), "SRVSQL\GESKI", "Accounting").Save(False)
    End Sub

    Private Function DsnName(ByVal kind As String) As String
        Return Path.GetFileName(_folder) & kind
    End Function

    ''' <summary>Runs a report file with one table and one sort slot to a PDF; gives what the engine wrote.</summary>
    Private Function RunReport(ByVal fill As Action(Of GReportDoc)) As String
        Dim report As String = Path.Combine(_folder, "List.rpt")
        ' Report definition: table Client with three fields, one group sort and one record sort,
        ' both on Code.
        File.WriteAllLines(report, {"table Client: Code, Name, BirthDate", "groupsort Client.Code", "sort Client.Code"})
        Dim pdf As String = Path.Combine(_folder, "List.pdf")
        Using doc As New GReportDoc
            doc.ReportFileName = report
            fill(doc)
            ' Destination and PDF name are set before Action, because setting Action = 1 is what
            ' runs the report; the PDF is read once the document is disposed.
            doc.Destination = GReportViewer.DestinationEnum.CRPEDestinationFile
            doc.PDFName = pdf
            doc.Action = 1
        End Using
        Return File.ReadAllText(pdf)
    End Function

    <Fact>
    Public Sub ReportGetsFormulasSelectionAndSort()
        Dim text As String = RunReport(Sub(doc)
                                           doc.Formulas(0) = "Title='Clients'"
                                           doc.SelectionFormula = "{Client.BirthDate} >= {d '2000-01-31'} and {Client.Created} < {ts '2026-12-15 08:30:00'}"
                                           ' The leading minus asks for a descending sort; record
                                           ' sort slot 0 receives it, while the group sort stays
                                           ' in its own slot.
                                           doc.SortFields(0) = "-{Client.Name}"
                                       End Sub)
        Assert.Contains("Formula Title = 'Clients'", text)
        ' The {d} literal must come out as a quoted date-time at midnight, and the {ts} literal as
        ' the same time quoted.
        Assert.Contains("Selection: {Client.BirthDate} >= ""2000-01-31 00:00:00"" and {Client.Created} < ""2026-12-15 08:30:00""", text)
        ' The group sort keeps its slot; index 0 is the first record sort.
        Assert.Contains("Sort: {Client.Code} AscendingOrder (group)", text)
        Assert.Contains("Sort: {Client.Name} DescendingOrder" & vbLf, text)
    End Sub

    <Fact>
    Public Sub SelectionRewritesADateThatFollowsATimestamp()
        ' The same literals in the reverse order check that a date is also rewritten when it comes
        ' after a timestamp.
        Dim text As String = RunReport(Sub(doc) doc.SelectionFormula = "{Client.Created} < {ts '2026-12-15 08:30:00'} and {Client.BirthDate} >= {d '2000-01-31'}")
        Assert.Contains("Selection: {Client.Created} < ""2026-12-15 08:30:00"" and {Client.BirthDate} >= ""2000-01-31 00:00:00""", text)
    End Sub

    <Theory>
    <InlineData("Access", "")>
    <InlineData("Server", "Accounting")>
    Public Sub ConnectReadsTheDsn(ByVal kind As String, ByVal database As String)
        Dim dsn As String = DsnName(kind)
        ' Only the DSN name differs between the two cases; the engine's text shows the server and
        ' database it resolved from it.
        Dim text As String = RunReport(Sub(doc) doc.Connect = "DSN=" & dsn & ";UID=sa;PWD=;")
        ' An Access DSN names its own database; a SQL Server DSN gives the database it holds.
        Assert.Contains("Table Client: server " & dsn & ", database " & If(database = "", dsn, database) & ",", text)
    End Sub

    <Fact>
    Public Sub FieldChecksMarkTheLabel()
        Dim gu As GGUI = New GUIGlobal().GU
        Dim startLabel As New Label, endLabel As New Label
        ' Dates are formatted with the current culture, as a user would type them into the fields.
        Dim day As String = New Date(2026, 12, 15).ToShortDateString()
        Dim later As String = New Date(2027, 1, 10).ToShortDateString()
        Assert.True(gu.IsDateFieldValid(day))
        Assert.False(gu.IsDateFieldValid(GGUI.NODATE))
        ' IsFieldValid receives the failed check and colours the label red.
        Assert.False(gu.IsFieldValid(gu.IsDateFieldValid("99/99/9999"), startLabel))
        Assert.Equal(Drawing.Color.Red, startLabel.ForeColor)
        ' A valid period, ending after it starts, clears the red mark left by the previous check.
        Assert.True(gu.IsPeriodFieldValid(day, later, startLabel, endLabel))
        Assert.NotEqual(Drawing.Color.Red, startLabel.ForeColor)
        ' A period whose end comes before its start marks the end label.
        Assert.False(gu.IsPeriodFieldValid(later, day, startLabel, endLabel))
        Assert.Equal(Drawing.Color.Red, endLabel.ForeColor)
    End Sub

    ''' <summary>A grid on the table Client (C1 Martin, C2 Dupont, C3 Durand) of the Access DSN.</summary>
    Private Function ClientGrid() As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ' Data.mdb is truncated to zero bytes, leaving an empty database, so CREATE TABLE never
        ' meets an older Client table.
        File.WriteAllBytes(Path.Combine(_folder, "Data.mdb"), New Byte() {})
        Using db As New GBasic.GMDB
            Assert.True(db.Init(DsnName("Access")))
            Assert.True(db.ExecuteQuery("CREATE TABLE Client (Code VARCHAR(10), Name VARCHAR(40))"))
            Assert.True(db.ExecuteQuery("INSERT INTO Client VALUES ('C1', 'Martin'), ('C2', 'Dupont'), ('C3', 'Durand')"))
        End Using
        ' The grid is not placed on a form, so it is given its own BindingContext.
        Return New C1.Win.C1TrueDBGrid.C1TrueDBGrid With {.BindingContext = New BindingContext}
    End Function

    <Fact>
    Public Sub GridShowsTheRowsOfItsQuery()
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ClientGrid()
        ' bResetGrid is False and the columns are mapped before Init; Code <> 'C2' leaves two rows
        ' ordered by code.
        Dim list As New GTDBGrid With {.List = grid, .bResetGrid = False, .Req = "SELECT Code, Name FROM Client WHERE Code <> 'C2' ORDER BY Code"}
        list.MultipleSelect = True
        list.MapColumn(1).DataField = "Name"
        list.MapColumn(0).DataField = "Code"
        Assert.True(list.Init(DsnName("Access")))
        Assert.Equal(2, list.RowCount)
        ' Row 1 of the Name column is the second row, client C3.
        Assert.Equal("Durand", grid.Columns(1).CellText(1))
        list.SelectAllRows()
        Assert.Equal(2, list.SelBookmarks.Count)
        ' Both rows become selected, and the entry at index 1 is expected to hold bookmark 0.
        Assert.Equal(0, CInt(list.SelBookmarks(1)))
    End Sub

    <Fact>
    Public Sub GridKeepsTheColumnsItsFormMappedOnTheQuerysFields()
        ' As the order lists do: Init on the query, then each column mapped to a field and captioned.
        Dim grid As C1.Win.C1TrueDBGrid.C1TrueDBGrid = ClientGrid()
        Dim list As New GTDBGrid With {.List = grid, .Req = "SELECT Code, Name FROM Client ORDER BY Code"}
        Assert.True(list.Init(DsnName("Access")))
        ' Columns are remapped after Init, with Name first; the caption is set directly on the
        ' grid column.
        list.MapColumn(0).DataField = "Name"
        list.MapColumn(0).Width = 1500
        list.MapColumn(1).DataField = "Code"
        grid.Columns(0).Caption = "Client"
        Assert.Equal("Martin", grid.Columns(0).CellText(0))
        list.Req = "SELECT Code, Name FROM Client WHERE Code = 'C2'"
        ' After Refresh on a new query, the caption and the field mapping must stay as set, and
        ' the one row is C2.
        list.Refresh()
        Assert.Equal({"Client", "Dupont", "C2"}, {grid.Columns(0).Caption, grid.Columns(0).CellText(0), grid.Columns(1).CellText(0)})
        ' The display column's width is expected to read 100, not the 1500 set through MapColumn.
        Assert.Equal(100, grid.Splits(0).DisplayColumns(0).Width)
    End Sub

    <Fact>
    Public Sub MailReachesTheServerWithItsAttachment()
        Dim attachment As String = Path.Combine(_folder, "ReaderLog.csv")
        File.WriteAllText(attachment, "card;date" & vbLf)
        Dim subject As String = "Reader log " & Path.GetFileName(_folder)
        ' Port from SMTP_PORT, defaulting to 2525; the recipient list is separated by semicolons.
        Dim mail As New MSMailParam With {.MSMail_Server = "localhost", .MSMail_Port = CInt(If(Environment.GetEnvironmentVariable("SMTP_PORT"), "2525")),
            .MSMail_From = "ski@example.org", .MSMail_ToList = "a@example.org; b@example.org", .MSMail_Subject = subject, .MSMail_AttachmentName = attachment}
        Assert.True(GGUI.SendToEMail(mail), GBasic.GBGlobal.GB.Error.message.Message)
        Dim folder As String = Path.Combine(If(Environment.GetEnvironmentVariable("MAIL_FOLDER"), "/tmp/enterprise-mail"), "new")
        Dim saved As String = Nothing
        ' The test polls up to 50 times, 100 ms apart (about five seconds), because the server may
        ' save the message after SendToEMail returns; the unique subject picks out this test's
        ' message.
        For i As Integer = 1 To 50
            saved = Directory.GetFiles(folder).Select(Function(f) File.ReadAllText(f)).FirstOrDefault(Function(t) t.Contains(subject))
            If saved IsNot Nothing Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.NotNull(saved)
        ' Both recipients of the semicolon list must reach the server.
        Assert.Contains("X-RcptTo: a@example.org, b@example.org", saved)
        Assert.Contains("filename=ReaderLog.csv", saved)
        ' A server that cannot be reached: no mail, and the error says why.
        mail.MSMail_Port = 1
        Assert.False(GGUI.SendToEMail(mail))
        Assert.NotEqual("", GBasic.GBGlobal.GB.Error.message.Message)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Both DSNs are deleted before the folder that holds the Access file.
        GBasic.GDsn.GetDSN(DsnName("Access")).Delete()
        GBasic.GDsn.GetDSN(DsnName("Server")).Delete()
        Directory.Delete(_folder, True)
    End Sub
End Class
