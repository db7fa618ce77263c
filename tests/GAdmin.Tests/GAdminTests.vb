''' <summary>The example's site, on which GGAdmin.Init runs once; Dispose removes it.</summary>
Public Class SiteFixture
    Implements IDisposable
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gadmintest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    Public ReadOnly Admin As New GGAdmin

    Public Sub New()
        Site.Setup(Root)
        GBGlobal.GB.SetNoMsgBoxForError()
        Admin.IsCentral = True
        Assert.True(Admin.Init(), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>The site, and the copy of GInvoicing.mdb that CleanInvoicing (CreateFrom) leaves in the temporary folder.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
        File.Delete(Path.Combine(GBGlobal.GB.Temp, "GInvoicing.mdb"))
    End Sub

    Public Function Current() As GSeason
        Dim season As New GSeason
        Assert.True(season.FindCurrent())
        Return season
    End Function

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
        Assert.True(files.CreateFrom(season, work.Current()), GBGlobal.GB.Error.ToString())
        Using db As New GMDBDAO
            Dim rs As DAO.Recordset = Nothing, n As Integer
            Assert.True(db.Init(Path.Combine(season.FullPath, "DB", "1", "GInvoicing.mdb")))
            Assert.True(db.ExecuteQueryWithResult("SELECT CompanyCode FROM Config", rs, n) AndAlso n = 1)
            Assert.True(db.ExecuteQueryWithResult("SELECT Code FROM Invoice", rs, n) AndAlso n = 0)
        End Using
        Assert.True(File.Exists(Path.Combine(season.FullPath, "DB", "GData.mdb")))
    End Sub

    <Fact>
    Public Sub CloseCurrentAndSetCurrentMoveTheData()
        Dim current As GSeason = work.Current()
        Dim dataPath As String = GBGlobal.GB.GCurrentPath
        work.Admin.DisconnectAll()
        Assert.True(files.CloseCurrent(current, False))
        Assert.True(File.Exists(Path.Combine(current.FullPath, "INI", "GSeason.ini")))
        Assert.False(Directory.Exists(Path.Combine(dataPath, "DB")))
        current.Status.Value = GSeason.TStatus.Stored
        Assert.True(files.SetCurrent(current))
        Assert.True(File.Exists(Path.Combine(dataPath, "INI", "GSeason.ini")))
        Assert.Empty(Directory.GetFileSystemEntries(current.FullPath))
        work.Admin.ConnectAll()
    End Sub

    <Fact>
    Public Sub ChangeTargetMovesTheDataAndItsDSN()
        Dim dest As String = Path.Combine(work.Root, "target" & Guid.NewGuid().ToString("N").Substring(0, 4))
        Dim before As String = GBGlobal.GB.GPath
        Assert.False(work.Admin.ChangeTarget(dest, False))
        Assert.Equal(before, GBGlobal.GB.GPath)
        Assert.True(work.Admin.ChangeTarget(dest, True), GBGlobal.GB.Error.ToString())
        Assert.Equal(dest, GBGlobal.GB.GCurrentPath)
        Assert.Equal(Path.Combine(dest, "DB", "GData.MDB"), GGBasic.LocalPath(GDsn.GetDSN("GData").AccessDBQ))
        Assert.True(File.Exists(Path.Combine(dest, "Admin", "GAdmin.mdb")))
    End Sub

    <Fact>
    Public Sub CleanLastTicketNumberEmptiesTheCounters()
        Dim device As String = Path.Combine(GBGlobal.GB.GPath, "DB", "GDevice.MDB")
        Using db As New GMDBDAO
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
        IO.File.WriteAllText(file, "[General]" & vbCrLf & "AccountingDate=2026-12-15" & vbCrLf & "User=ANNA" & vbCrLf & "CashDesk=01" & vbCrLf & "CashDeskModel=CAISSE" & vbCrLf & "PositionNumber=1" & vbCrLf & "Status=3" & vbCrLf & "[Trans]" & vbCrLf & "Sender=02" & vbCrLf)
        Assert.True(work.Admin.CheckSCashState(New GBString("1"), New GConfig(file)))
        Assert.Equal("02", Site.Ini(file, "Trans", "Receiver"))
        IO.File.WriteAllText(file, "[General]" & vbCrLf & "User=ANNA" & vbCrLf)
        Assert.False(work.Admin.CheckSCashState(New GBString("1"), New GConfig(file)))
    End Sub

End Class
