Imports Microsoft.Win32

''' <summary>
''' A site of its own in the folder given (run with a registry of its own): G7Path with the models,
''' the current season 2026 in GCurrentPath and season 2025 stored in the seasons' folder. It runs
''' GGAdmin.Init, creates season 2027 from the current one, activates it (007 upgrades it), moves
''' season 2026 out and back, changes the data target, compacts the databases, checks one cash
''' state that the sales table lacks, and prints the seasons, the folders and the check's result.
''' Two shifts of the day are loaded into accounting first. With --show it opens each screen of
''' GGAdmin, and prints what the cash-state screen wrote into the day's cash-state files.
''' </summary>
Module Program
    Private root As String

    Function Main(ByVal args() As String) As Integer
        ' GetFullPath resolves a relative argument against the current directory, so the folders
        ' that Setup writes into the registry and every path built from root are absolute. A
        ' missing argument throws before anything is set up.
        root = Path.GetFullPath(args(0))
        Site.Setup(root)
        ' Errors go into GB.Error instead of message boxes, so Check can put their text into the
        ' exception it throws.
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim admin As New GGAdmin
        admin.IsCentral = True
        ' Check throws on False, so each later step can assume that the earlier ones succeeded.
        Check(admin.Init(), "GGAdmin.Init")
        Console.WriteLine("Init: administrator " & admin.ADMConfig.Administrator.Value & ", current season " & GBGlobal.GB.ActiveSeasonCode)
        Dim company As New GBString("1")
        ' AndAlso stops at the first failure: if InitGA fails, InitGI and InitGT are not called,
        ' and the message names all three.
        Check(admin.InitGA(company) AndAlso admin.InitGI(company) AndAlso admin.InitGT(), "InitGA/GI/GT")
        Dim shifts As New GSale.GCollectionGSCashState
        ' Two shifts on the same day, of 91 and 40 euros. Each Site.Shift call also writes its
        ' cash-state .ini beside the shift's data.
        shifts.Add(Site.Shift(New Date(2026, 12, 15), 91)) : shifts.Add(Site.Shift(New Date(2026, 12, 15), 40))
        ' The shifts go into accounting here, and the CashState count after ChangeTarget shows
        ' whether they are still there.
        Check(GAccount.GAGlobal.GA.LoadSCashStates(shifts, False, 0, 0, 0, 0), "LoadSCashStates")
        ' The same instance handles every season file step below: CreateFrom, Activate,
        ' CloseCurrent and SetCurrent.
        Dim files As New GMFileSeason

        Dim current As New GSeason
        ' The current season's record supplies the dates that the new season shifts by one year.
        Check(current.FindCurrent(), "FindCurrent")
        Dim season As New GSeason
        season.Code.Value = "2027" : season.Label.Value = "Season 2027"
        season.StartDate.Value = current.StartDate.Value.AddYears(1) : season.EndDate.Value = current.EndDate.Value.AddYears(1)
        season.path.Value = Path.Combine(root, "seasons") : season.Status.Value = GSeason.TStatus.Stored
        ' The season's record must exist before CreateFrom, which fills season.FullPath from the
        ' current season's files.
        Check(New GMSeason().Add(season), "Season 2027")
        Check(files.CreateFrom(season, current), "CreateFrom")
        ' Substring(Length + 1) removes the season folder and its separator, so the entries print
        ' as sorted relative paths.
        Console.WriteLine("CreateFrom 2026: " & season.FullPath & " holds " & String.Join(", ", Directory.GetFileSystemEntries(season.FullPath, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(season.FullPath.Length + 1)).OrderBy(Function(f) f)))
        Using db As New GMDBDAO
            Dim rs As DAO.Recordset = Nothing
            ' If the query fails, AndAlso stops before rs.EOF, so rs is never read while Nothing.
            ' Not rs.EOF requires at least one Period row in the new season's GData.
            Check(db.Init(Path.Combine(season.FullPath, "DB", "GData.MDB")) AndAlso db.ExecuteQueryWithResult("SELECT StartDate, EndDate FROM Period", rs, 0) AndAlso Not rs.EOF, "Period of 2027")
            Console.WriteLine("  its GData's period (2026-12-20 - 2027-01-05 in 2026): " & CDate(rs.Fields("StartDate").Value).ToString("yyyy-MM-dd") & " - " & CDate(rs.Fields("EndDate").Value).ToString("yyyy-MM-dd"))
        End Using

        ' Connections are closed before the season's files are switched. ConnectAll reopens them
        ' only after the current season is active again.
        admin.DisconnectAll()
        Check(files.Activate(season), "Activate 2027")
        ' The new season's local GDevice.INI is read, while Setup wrote a version only for the
        ' current season's folder. The printed value therefore shows what activation left there.
        Console.WriteLine("Activate 2027: GPath " & GBGlobal.GB.GPath & ", active season " & GBGlobal.GB.ActiveSeasonCode & ", local data version " & Site.Ini(Path.Combine(root, "local", "LOCALINI", "2027", "GDevice.INI"), "Ixnorel", "Version"))
        Console.Write("  " & File.ReadAllText(Path.Combine(root, "local", "Log", "GVersion.log")))

        Check(files.CloseCurrent(current, False), "CloseCurrent 2026")
        Console.WriteLine("CloseCurrent 2026: " & current.FullPath & " holds " & String.Join(", ", Directory.GetDirectories(current.FullPath).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)) & "; GCurrentPath holds " & String.Join(", ", Directory.GetDirectories(GBGlobal.GB.GCurrentPath).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f)))
        ' The season is given Stored status before SetCurrent brings it back.
        current.Status.Value = GSeason.TStatus.Stored
        Check(files.SetCurrent(current), "SetCurrent 2026")
        ' FindCurrent reloads the record after SetCurrent, so Activate gets it as now recorded. If
        ' it is not found, Activate is skipped.
        Check(current.FindCurrent() AndAlso files.Activate(current), "Activate 2026")
        Console.WriteLine("SetCurrent 2026 and Activate: GPath " & GBGlobal.GB.GPath & ", active season " & GBGlobal.GB.ActiveSeasonCode & ", " & current.FullPath &  " holds " & Directory.GetFileSystemEntries(current.FullPath).Length & " entries")
        admin.ConnectAll()

        Check(admin.ChangeTarget(Path.Combine(root, "target"), True), "ChangeTarget")
        ' The old folder is tested for its DB subfolder to show whether ChangeTarget moved the
        ' databases out or left them.
        Console.WriteLine("ChangeTarget: GPath " & GBGlobal.GB.GPath & ", GCurrentPath " & GBGlobal.GB.GCurrentPath & ", old folder " & If(Directory.Exists(Path.Combine(root, "current", "DB")), "still holds DB", "emptied"))
        ' Each DSN's database path is printed to show where ChangeTarget pointed it. GetDSN's
        ' result is used directly, so each of these names must exist.
        For Each dsn As String In {"GAdmin", "GData", "GSafe", "GDevice", "GSale", "GAccount1", "GInvoicing1"}
            Console.WriteLine("  DSN " & dsn & " -> " & GGBasic.LocalPath(GDsn.GetDSN(dsn).AccessDBQ))
        Next
        Dim loaded As GMDBResultSet = Nothing, count As Integer
        ' With both shifts loaded, count should be 2.
        Check(GAccount.GAGlobal.GA.ExecuteQueryWithResult("SELECT InternalRef FROM CashState", loaded, count), "CashState")
        Console.WriteLine("  accounting (GAccount1) holds " & count & " shifts")

        Console.WriteLine("Compact: " & New GMCompactDB().Compact("1") & ", " & String.Join(", ", Directory.GetFiles(Path.Combine(GBGlobal.GB.GPath, "DB"), "*.bak", SearchOption.AllDirectories).Select(Function(f) f.Substring(GBGlobal.GB.GPath.Length + 1)).OrderBy(Function(f) f)))

        ' The cash states of the day: the two shifts' files, one of a shift that the sales table lacks and one that cannot be read.
        Dim day As String = Path.Combine(GBGlobal.GB.GPath, "DB", "1", "20261215")
        Dim cashStateFile As String = Path.Combine(day, "1-PAUL-CAISSE-02-1.ini")
        File.WriteAllText(cashStateFile, "[General]" & vbCrLf & "AccountingDate=2026-12-15" & vbCrLf & "User=PAUL" & vbCrLf & "CashDesk=02" & vbCrLf & "CashDeskModel=CAISSE" & vbCrLf & "PositionNumber=1" & vbCrLf & "Status=3" & vbCrLf & "[Trans]" & vbCrLf & "Sender=02" & vbCrLf)
        ' A copy of ANNA's position-1 file, saved as position 0, with a non-numeric PositionNumber
        ' that cannot be read.
        File.WriteAllText(Path.Combine(day, "1-ANNA-CAISSE-01-0.ini"), File.ReadAllText(Path.Combine(day, "1-ANNA-CAISSE-01-1.ini")).Replace("PositionNumber=1", "PositionNumber=x"))
        ' The result is printed, not passed to Check, so False does not stop the program.
        Dim ok As Boolean = admin.CheckSCashState(company, New GConfig(cashStateFile))
        Console.WriteLine("CheckSCashState (not in SCashState): " & ok & ", Trans Receiver written " & Site.Ini(cashStateFile, "Trans", "Receiver"))

        Console.WriteLine("Seasons:")
        For Each s As GSeason In New GMSeason().List()
            Console.WriteLine("  " & s.Code.Value & " " & s.Label.Value & " " & s.StartDate.DateFormatStringDB & " - " & s.EndDate.DateFormatStringDB & " " & CType(s.Status.Value, GSeason.TStatus).ToString() & " in " & s.GetDataPath())
        Next
        Console.WriteLine("Folders: GPath " & GBGlobal.GB.GPath & ", GCurrentPath " & GBGlobal.GB.GCurrentPath & ", GSharedPath " & GBasicCS.GG7.GetGSharedPath() & ", seasons " & String.Join(", ", Directory.GetDirectories(Path.Combine(root, "seasons")).Select(Function(f) Path.GetFileName(f))))

        If args.Contains("--show") Then
            admin.ShowCSAnalyserList(company)
            ' The files are sorted by name, and Turnover and Receiver are read back from each one.
            ' A missing key prints as empty.
            For Each f As String In Directory.GetFiles(day, "*.ini").OrderBy(Function(x) x)
                Console.WriteLine("  " & Path.GetFileName(f) & ": Turnover " & Site.Ini(f, "General", "Turnover") & ", Receiver " & Site.Ini(f, "Trans", "Receiver"))
            Next
            admin.ShowAccountAnalyser(company)
            admin.ShowDBConfig(GData.GDeclaration.EDatabaseDescriptor.EDDDallaBex, company, New DallaBex.GGCGlobal().GGC, GAdmin.GDeclaration.EDBCreateMode.EDBCCreate, True, "Accounting", New GBString)
            admin.ShowDBCreate()
            admin.ShowDBTransfert()
            admin.ShowToolsEncryption()
        End If
        ' These steps run only when every Check passed, because a thrown exception leaves Main
        ' before them.
        admin.DisconnectAll()
        admin.DisconnectDB()
        Return 0
    End Function

    ''' <summary>
    ''' Main has no handler, so the exception ends the program with the failed step and GB.Error in
    ''' its message.
    ''' </summary>
    Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New InvalidOperationException(what & " failed: " & GBGlobal.GB.Error.ToString())
    End Sub
End Module
