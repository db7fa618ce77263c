''' <summary>The example's site, on which GGAdmin.Init runs once; Dispose removes it.</summary>
Public Class SiteFixture
    Implements IDisposable
    ''' <summary>
    ''' Eight hex characters of a GUID keep parallel or leftover sites apart.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gadmintest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Admin As New GGAdmin

    ''' <summary>
    ''' xUnit builds this once for the whole test class. Every test therefore shares this site and
    ''' the state the other tests leave in it.
    ''' </summary>
    Public Sub New()
        Site.Setup(Root)
        GBGlobal.GB.SetNoMsgBoxForError()
        ' Set before Init so the admin starts as the central post.
        Admin.IsCentral = True
        ' Init's failure text comes from GB.Error, which the assert shows as its message.
        Assert.True(Admin.Init(), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>The site, and the copy of GInvoicing.mdb that CleanInvoicing (CreateFrom) leaves in the temporary folder.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
        File.Delete(Path.Combine(GBGlobal.GB.Temp, "GInvoicing.mdb"))
    End Sub

    Public Function Current() As GSeason
        Dim season As New GSeason
        ' Fails the calling test if the site has no current season.
        Assert.True(season.FindCurrent())
        Return season
    End Function

    ''' <summary>
    ''' Builds a stored season that is not yet saved, dated 1 Nov 2027 to 30 Apr 2028, with its
    ''' folders under Root\seasons.
    ''' </summary>
    Public Function NewSeason(ByVal code As String) As GSeason
        Dim season As New GSeason
        season.Status.Value = GSeason.TStatus.Stored
        season.Code.Value = code : season.Label.Value = "Season " & code
        season.StartDate.Value = New Date(2027, 11, 1) : season.EndDate.Value = New Date(2028, 4, 30)
        season.path.Value = Path.Combine(Root, "seasons")
        Return season
    End Function
End Class

Public Class GAdminTests
    Implements IClassFixture(Of SiteFixture)

    Private ReadOnly work As SiteFixture
    ''' <summary>
    ''' A new GMFileSeason for each test, unlike the shared fixture.
    ''' </summary>
    Private ReadOnly files As New GMFileSeason

    Public Sub New(ByVal fixture As SiteFixture)
        work = fixture
    End Sub

    <Fact>
    Public Sub CreateMakesTheFoldersAndTheIni()
        Dim season As GSeason = work.NewSeason("C1")
        Assert.True(files.Create(season))
        Assert.True(File.Exists(Path.Combine(season.FullPath, "DB", "GSale.mdb")))
        Assert.Equal("C1", Site.Ini(Path.Combine(season.FullPath, "INI", "GSeason.ini"), "Season", "Code"))
    End Sub

    <Fact>
    Public Sub CreateFromCopiesTheModelAndCleansInvoicing()
        Dim season As GSeason = work.NewSeason("C2")
        ' The new season is made from the current one. The GInvoicing copy must keep its single
        ' Config row and lose every Invoice.
        Assert.True(files.CreateFrom(season, work.Current()), GBGlobal.GB.Error.ToString())
        Using db As New GMDBDAO
            Dim rs As DAO.Recordset = Nothing, n As Integer
            Assert.True(db.Init(Path.Combine(season.FullPath, "DB", "1", "GInvoicing.mdb")))
            Assert.True(db.ExecuteQueryWithResult("SELECT CompanyCode FROM Config", rs, n) AndAlso n = 1)
            Assert.True(db.ExecuteQueryWithResult("SELECT Code FROM Invoice", rs, n) AndAlso n = 0)
        End Using
        ' The current season's GData, with its period moved by the 365 days between the two seasons.
        Using db As New GMDBDAO
            Dim rs As DAO.Recordset = Nothing, n As Integer
            Assert.True(db.Init(Path.Combine(season.FullPath, "DB", "GData.MDB")) AndAlso db.ExecuteQueryWithResult("SELECT StartDate FROM Period", rs, n) AndAlso n = 1)
            Assert.Equal(New Date(2027, 12, 20), CDate(rs.Fields("StartDate").Value))
        End Using
    End Sub

    <Fact>
    Public Sub CloseCurrentAndSetCurrentMoveTheData()
        Dim current As GSeason = work.Current()
        Dim dataPath As String = GBGlobal.GB.GCurrentPath
        ' Data files are disconnected first so they can be moved. ConnectAll at the end reconnects
        ' them for the tests that follow on the shared site.
        work.Admin.DisconnectAll()
        Assert.True(files.CloseCurrent(current, False))
        Assert.True(File.Exists(Path.Combine(current.FullPath, "INI", "GSeason.ini")))
        ' Closing moves the data out of the current path and into the season's folder.
        Assert.False(Directory.Exists(Path.Combine(dataPath, "DB")))
        ' SetCurrent expects a stored season, so the status is reset before the data is moved
        ' back.
        current.Status.Value = GSeason.TStatus.Stored
        Assert.True(files.SetCurrent(current))
        Assert.True(File.Exists(Path.Combine(dataPath, "INI", "GSeason.ini")))
        ' After SetCurrent the season folder must be empty, because everything went back to the
        ' current path.
        Assert.Empty(Directory.GetFileSystemEntries(current.FullPath))
        work.Admin.ConnectAll()
    End Sub

    <Fact>
    Public Sub ChangeTargetMovesTheDataAndItsDSN()
        ' A fresh target under Root, so each run moves to a folder that does not exist yet.
        Dim dest As String = Path.Combine(work.Root, "target" & Guid.NewGuid().ToString("N").Substring(0, 4))
        Dim before As String = GBGlobal.GB.GPath
        Dim shifts As New GSale.GCollectionGSCashState
        ' A shift of 91 is loaded into company 1's accounting. Its CashState row must still be
        ' found after the move.
        Dim shift As GSale.GSCashState = Site.Shift(New Date(2026, 12, 17), 91)
        shifts.Add(shift)
        Assert.True(work.Admin.InitGA(New GBString("1")) AndAlso GAccount.GAGlobal.GA.LoadSCashStates(shifts, False, 0, 0, 0, 0))
        ' With False as the second argument the move is refused and GPath stays where it was.
        Assert.False(work.Admin.ChangeTarget(dest, False))
        Assert.Equal(before, GBGlobal.GB.GPath)
        ' With True, the current path, the GData DSN and the company's GAccount1 DSN all point
        ' under dest.
        Assert.True(work.Admin.ChangeTarget(dest, True), GBGlobal.GB.Error.ToString())
        Assert.Equal(dest, GBGlobal.GB.GCurrentPath)
        Assert.Equal(Path.Combine(dest, "DB", "GData.MDB"), GGBasic.LocalPath(GDsn.GetDSN("GData").AccessDBQ))
        Assert.True(File.Exists(Path.Combine(dest, "Admin", "GAdmin.mdb")))
        ' The company's accounting follows its data.
        Assert.Equal(Path.Combine(dest, "DB", "1", "GAccount.MDB"), GGBasic.LocalPath(GDsn.GetDSN("GAccount1").AccessDBQ))
        Dim rs As GMDBResultSet = Nothing, n As Integer
        ' Queries through the already loaded accounting connection. Finding the shift's row shows
        ' it reaches the moved GAccount file.
        Assert.True(GAccount.GAGlobal.GA.MDB.ExecuteQueryWithParameters("SELECT InternalRef FROM CashState WHERE InternalRef = @p0", rs, n, shift.InternalRef) AndAlso n = 1)
    End Sub

    <Fact>
    Public Sub CompactLeavesABackupBesideEachDatabase()
        Assert.True(work.Admin.InitGA(New GBString("1")))
        ' Compacting company 1 must leave a .bak next to GData, GSafe and GDevice in GPath\DB.
        Assert.True(New GMCompactDB().Compact("1"), GBGlobal.GB.Error.ToString())
        Dim db As String = Path.Combine(GBGlobal.GB.GPath, "DB")
        For Each name As String In {"GData", "GSafe", "GDevice"}
            Assert.True(File.Exists(Path.Combine(db, name & ".bak")), name)
        Next
    End Sub

    <Fact>
    Public Sub CleanLastTicketNumberEmptiesTheCounters()
        Dim device As String = Path.Combine(GBGlobal.GB.GPath, "DB", "GDevice.MDB")
        Using db As New GMDBDAO
            ' Seeds one counter row directly through DAO, so the clean has something to remove.
            Assert.True(db.Init(device) AndAlso db.ExecuteQuery("INSERT INTO LastTicketNumber (CompanyCode, CashDeskCode, Number) VALUES ('1', '01', 42)"))
        End Using
        Assert.True(GAdmin.GGlobal.CleanLastTicketNumber(True))
        Using db As New GMDBDAO
            Dim rs As DAO.Recordset = Nothing, n As Integer
            Assert.True(db.Init(device) AndAlso db.ExecuteQueryWithResult("SELECT Number FROM LastTicketNumber", rs, n) AndAlso n = 0)
        End Using
    End Sub

    <Fact>
    Public Sub CheckSCashStateFindsACashStateMissingFromTheTable()
        Dim file As String = Path.Combine(work.Root, "cs.ini")
        ' A complete General section with Trans Sender=02. The check fills Receiver with the
        ' sender's value.
        IO.File.WriteAllText(file, "[General]" & vbCrLf & "AccountingDate=2026-12-15" & vbCrLf & "User=ANNA" & vbCrLf & "CashDesk=01" & vbCrLf & "CashDeskModel=CAISSE" & vbCrLf & "PositionNumber=1" & vbCrLf & "Status=3" & vbCrLf & "[Trans]" & vbCrLf & "Sender=02" & vbCrLf)
        Assert.True(work.Admin.CheckSCashState(New GBString("1"), New GConfig(file)))
        Assert.Equal("02", Site.Ini(file, "Trans", "Receiver"))
        IO.File.WriteAllText(file, "[General]" & vbCrLf & "User=ANNA" & vbCrLf)
        ' With only User given, the check returns False.
        Assert.False(work.Admin.CheckSCashState(New GBString("1"), New GConfig(file)))
    End Sub

    <Fact>
    Public Sub CheckSCashStateWritesTheSalesOfTheShiftAsItsTurnover()
        ' The cash state ini lies beside the shift's file, differing only in its extension. The
        ' expected Turnover of 91 is the sales amount given to Site.Shift.
        Dim file As String = Path.ChangeExtension(GGBasic.LocalPath(Site.Shift(New Date(2026, 12, 16), 91).FileName), ".ini")
        Assert.True(work.Admin.CheckSCashState(New GBString("1"), New GConfig(file)))
        Assert.Equal("91", Site.Ini(file, "General", "Turnover"))
    End Sub

    <Fact>
    Public Sub CashStateScreenListsAnUnreadableFileAndChecksTheOthers()
        ' The day folder is named yyyyMMdd under company 1's DB folder. The screen lists files by
        ' their path relative to the company folder.
        Dim day As String = Path.Combine(GBGlobal.GB.GPath, "DB", "1", "20261218")
        Directory.CreateDirectory(day)
        Dim text As String = "[General]" & vbCrLf & "AccountingDate=2026-12-18" & vbCrLf & "User=ANNA" & vbCrLf & "CashDesk=01" & vbCrLf & "CashDeskModel=CAISSE" & vbCrLf & "PositionNumber=1" & vbCrLf & "Status=3" & vbCrLf & "[Trans]" & vbCrLf & "Sender=02" & vbCrLf
        ' PositionNumber=x cannot be read as a number, so a.ini must be listed as unreadable.
        ' b.ini is identical apart from that line.
        File.WriteAllText(Path.Combine(day, "a.ini"), text.Replace("PositionNumber=1", "PositionNumber=x"))
        File.WriteAllText(Path.Combine(day, "b.ini"), text)
        Using form As New frmCSAnalyserList With {.CompanyCode = New GBString("1")}
            form.Show()
            ' The form has a single ListView. Each item's text is the relative path and its second
            ' column is the status.
            Dim items = form.Controls.OfType(Of Windows.Forms.ListView).Single().Items.Cast(Of Windows.Forms.ListViewItem)
            Assert.Equal("unreadable", items.Single(Function(i) i.Text = Path.Combine("20261218", "a.ini")).SubItems(1).Text)
            Assert.Equal("checked", items.Single(Function(i) i.Text = Path.Combine("20261218", "b.ini")).SubItems(1).Text)
        End Using
        ' Checking from the screen writes Receiver just as CheckSCashState does.
        Assert.Equal("02", Site.Ini(Path.Combine(day, "b.ini"), "Trans", "Receiver"))
    End Sub

    <Fact>
    Public Sub AccountingScreenListsTheLoadedShiftsAndNoNewRow()
        Dim shifts As New GSale.GCollectionGSCashState
        shifts.Add(Site.Shift(New Date(2026, 12, 19), 40))
        Assert.True(work.Admin.InitGA(New GBString("1")) AndAlso GAccount.GAGlobal.GA.LoadSCashStates(shifts, False, 0, 0, 0, 0))
        Dim rs As GMDBResultSet = Nothing, n As Integer
        Assert.True(GAccount.GAGlobal.GA.ExecuteQueryWithResult("SELECT InternalRef FROM CashState", rs, n))
        Using form As New frmAccountAnalyser With {.CompanyCode = New GBString("1")}
            form.Show()
            ' The grid must show exactly the CashState rows. A DataGridView that allows adding
            ' rows would show one more.
            Assert.Equal(n, form.Controls.OfType(Of Windows.Forms.DataGridView).Single().Rows.Count)
        End Using
    End Sub

End Class
