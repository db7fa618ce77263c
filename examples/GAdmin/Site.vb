Imports Microsoft.Win32

''' <summary>
''' The site: G7Path (root/g7) with 007's models and the empty model databases, the current season
''' 2026 in root/current (GPath and GCurrentPath), season 2025 stored in root/seasons/2025, the
''' workstation's local data in root/local (GAdmin.ini, LOCALINI/2026 at version 16.0.0), the
''' shared data in root/shared; GAdmin.mdb with both seasons and the administrator admin / snow;
''' GData with the euro as main currency and a period of the season.
''' </summary>
Public Class Site
    Public Shared Sub Setup(ByVal root As String)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        Using key As RegistryKey = Registry.Users.CreateSubKey(".Default\Software\IXNOREL\GENERAL")
            key.SetValue("G7Path", Path.Combine(root, "g7"))
            key.SetValue("GPath", Path.Combine(root, "current"))
            key.SetValue("GCurrentPath", Path.Combine(root, "current"))
            key.SetValue("GLocalPath", Path.Combine(root, "local"))
            key.SetValue("GSharedPath", Path.Combine(root, "shared"))
        End Using
        Dim g7 As String = Path.Combine(root, "g7")
        Dim models As String = Path.Combine(bin, "..", "..", "G7Version", "Debug")
        For Each model As String In {"MODELADMIN", "MODELLOCALDB", "MODELLOCALINI"}
            GBGlobal.GB.CopyAllDirectory(Path.Combine(models, model), Path.Combine(g7, model), "*", True)
        Next
        Directory.CreateDirectory(Path.Combine(g7, "ModelINI"))
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(g7, "ModelINI", "GData.ini"), True)
        For Each model As String In {"GData", "GSale", "GInvoicing"}
            Using db As New GMDBDAO
                db.Init(Path.Combine(g7, "ModelDB", model & ".mdb"))
            End Using
        Next
        For Each season As String In {Path.Combine("current"), Path.Combine("seasons", "2025")}
            Dim folder As String = Path.Combine(root, season)
            Directory.CreateDirectory(Path.Combine(folder, "DB"))
            Directory.CreateDirectory(Path.Combine(folder, "INI"))
            File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(folder, "INI", "GData.ini"), True)
            Dim code As String = If(season = "current", "2026", "2025")
            File.WriteAllText(Path.Combine(folder, "INI", "GSeason.ini"), "[Season]" & vbCrLf & "Code=" & code & vbCrLf & "Label=Season " & code & vbCrLf)
        Next
        Directory.CreateDirectory(Path.Combine(root, "current", "Model", "ActionPad"))
        Directory.CreateDirectory(Path.Combine(root, "shared"))
        Dim local As String = Path.Combine(root, "local")
        Directory.CreateDirectory(Path.Combine(local, "Admin"))
        File.WriteAllText(Path.Combine(local, "Admin", "GAdmin.ini"), "[Database]" & vbCrLf & "Message=Message\GMGAdmin.mdb" & vbCrLf &
                          "[Season]" & vbCrLf & "Path=" & Path.Combine(root, "seasons") & vbCrLf &
                          "[DSN]" & vbCrLf & "1=GData" & vbCrLf & "2=GSafe" & vbCrLf & "3=GDevice" & vbCrLf & "[SharedDB]" & vbCrLf & "GSale=GSale.MDB" & vbCrLf)
        Directory.CreateDirectory(Path.Combine(local, "LOCALINI", "2026"))
        File.WriteAllText(Path.Combine(local, "LOCALINI", "2026", "GDevice.INI"), "[Ixnorel]" & vbCrLf & "Version=16.0.0" & vbCrLf)
        File.Copy(Path.Combine(local, "LOCALINI", "2026", "GDevice.INI"), Path.Combine(local, "LOCALINI", "GDevice.INI"), True)
        Directory.CreateDirectory(Path.Combine(local, "LOCALDB", "2026"))

        ' GAdmin.mdb from 007's model, with its seasons and the administrator (table Config).
        Dim adminDB As String = Path.Combine(root, "current", "Admin", "GAdmin.mdb")
        Directory.CreateDirectory(Path.GetDirectoryName(adminDB))
        File.Copy(Path.Combine(g7, "MODELADMIN", "GAdmin.mdb"), adminDB, True)
        GDsn.MakeDsnAccess("GAdminSite", adminDB).Save(False)
        Using db As New GMDB
            Check(db.Init("GAdminSite") AndAlso db.ExecuteQuery("DELETE FROM Season") AndAlso
                  db.ExecuteQueryWithParameters("INSERT INTO Config (Administrator, Password) VALUES (@p0, @p1)", "admin", "snow"), "GAdmin.mdb")
            For Each year As Integer In {2025, 2026}
                Check(db.ExecuteQueryWithParameters("INSERT INTO Season (Code, Label, StartDate, EndDate) VALUES (@p0, @p1, @p2, @p3)", CStr(year), "Season " & year, New Date(year, 11, 1), New Date(year + 1, 4, 30)), "season " & year)
            Next
        End Using
        GDsn.GetDSN("GAdminSite").Delete()
        ' GData: the main currency (978, the euro) and a period of the season, which CreateFrom moves into the new season.
        GDsn.MakeDsnAccess("GDataSite", Path.Combine(root, "current", "DB", "GData.MDB")).Save(False)
        Using db As New GMDB
            Check(db.Init("GDataSite") AndAlso db.ExecuteQuery("INSERT INTO Config (MainCurrency_CompanyCode, MainCurrency_Code) VALUES ('1', '978')") AndAlso
                  db.ExecuteQuery("INSERT INTO TCurrency (CompanyCode, Code, CodeAlpha, Label, CurrencyType, BusinessRoundRule, CashRoundRule) VALUES ('1', '978', 'EUR', 'Euro', 0, 0, 0)") AndAlso
                  db.ExecuteQueryWithParameters("INSERT INTO Period (CompanyCode, Calendar_Type, Calendar_Code, InternalRef, StartDate, EndDate) VALUES ('1', 1, 'SEASON', 1, @p0, @p1)", New Date(2026, 12, 20), New Date(2027, 1, 5)), "GData.MDB")
        End Using
        GDsn.GetDSN("GDataSite").Delete()
        ' Company 1's invoicing database, which CreateFrom cleans into the new season.
        Using db As New GMDBDAO
            Check(db.Init(Path.Combine(root, "current", "DB", "1", "GInvoicing.mdb")) AndAlso db.ExecuteQuery("INSERT INTO Config (CompanyCode) VALUES ('1')") AndAlso db.ExecuteQuery("INSERT INTO Invoice (CompanyCode, Code) VALUES ('1', 'F-1')"), "GInvoicing.mdb")
        End Using
    End Sub

    ''' <summary>
    ''' A shift of ANNA at cash desk 01 (model CAISSE) closed on the day, in GPath\DB\1\yyyyMMdd: a sale
    ''' of the amount in euros and its payment. Its cash-state file (the .ini beside it) names it.
    ''' </summary>
    Public Shared Function Shift(ByVal day As Date, ByVal amount As Double) As GSale.GSCashState
        Dim gsl As GSale.GGSale = New GSale.GSLGlobal().GSL
        Check(gsl.CreateCurrentSCashState(New GBString("1"), New GBString("ANNA"), New GBString("CAISSE"), New GBString("01")), "ANNA's shift")
        For Each kind As GSale.GDeclaration.EOperation In {GSale.GDeclaration.EOperation.Sale, GSale.GDeclaration.EOperation.Payment}
            Dim operation As New GSale.GSOperation With {.InternalRef = kind, .OperationType = kind, .Quantity = 1}
            operation.Amount.Value = amount : operation.CurrencyCode.Value = "978"
            Check(gsl.AddNewUpdateSOperation(operation), "operation")
        Next
        Check(gsl.StopCashDesk(New GBDate(day)), "StopCashDesk")
        Dim cs As GSale.GSCashState = gsl.SCashState
        File.WriteAllText(Path.ChangeExtension(GGBasic.LocalPath(cs.FileName), ".ini"), "[General]" & vbCrLf & "AccountingDate=" & day.ToString("yyyy-MM-dd") & vbCrLf & "User=ANNA" & vbCrLf &
                          "CashDesk=01" & vbCrLf & "CashDeskModel=CAISSE" & vbCrLf & "PositionNumber=" & cs.PositionNumber & vbCrLf & "Status=0" & vbCrLf)
        Return cs
    End Function

    Public Shared Function Ini(ByVal file As String, ByVal section As String, ByVal key As String) As String
        Dim value As String = ""
        Call New GConfig(file).ReadString(section, key, "", value, False)
        Return value
    End Function

    Private Shared Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New InvalidOperationException(what & " failed: " & GBGlobal.GB.Error.ToString())
    End Sub
End Class
