' The batch runs as the README runs it (examples/GRideShiftMaker: its workstation in a folder of
' its own, HOME and MONO_REGISTRY_PATH there): HOTEL's two cards ride five times on two days, the
' second day a holiday (55 instead of 40); SCHOOL has no ride contract.

''' <summary>
''' Three runs on one workstation: accdate=-1; then, with a ride of the first card three days ago
''' added, a run without argument and one with startdate= that day.
''' </summary>
Public Class RideRuns
    Implements IDisposable

    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "rideshifttest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>The sale operations (ride date and amount) of the shift each run closed.</summary>
    Public ReadOnly Sales As New List(Of List(Of String))
    Public ReadOnly Log As String

    Public Sub New()
        Directory.CreateDirectory(Root)
        Run("accdate=-1")
        Query(Path.Combine(Root, "DB", "SD370.MDB"), "", "INSERT INTO ACSkiRide (PermissionId, SDSerialNumber, RideDate) VALUES ('12_0101_1', '3-0012340001', @p0)", Today.AddDays(-3).AddHours(10))
        Run()
        Run("startdate=" & Today.AddDays(-3).ToString("dd\/MM\/yyyy"))
        Log = String.Join("", Directory.GetFiles(Path.Combine(Root, "History"), "log.txt", SearchOption.AllDirectories).Select(AddressOf File.ReadAllText))
    End Sub

    Private Sub Run(ByVal ParamArray Args() As String)
        Dim info As New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "GRideShiftMakerExample.exe") & """ " & Root & " " & String.Join(" ", Args)) With {.UseShellExecute = False, .RedirectStandardOutput = True}
        info.EnvironmentVariables("HOME") = Root
        info.EnvironmentVariables("MONO_REGISTRY_PATH") = Path.Combine(Root, "registry")
        Dim before As New HashSet(Of String)(Directory.GetFiles(Root, "1-AUTO-*.mdb", SearchOption.AllDirectories))
        Using p As Process = Process.Start(info)
            p.StandardOutput.ReadToEnd()
            p.WaitForExit()
        End Using
        Dim shift As String = Directory.GetFiles(Root, "1-AUTO-*.mdb", SearchOption.AllDirectories).Single(Function(f) Not before.Contains(f))
        Sales.Add(Query(shift, "StartValidityDate Amount PriceGroupCode", "SELECT StartValidityDate, Amount, PriceGroupCode FROM SOperation WHERE OperationType = @p0 ORDER BY InternalRef", CInt(GSale.GDeclaration.EOperation.Sale)))
    End Sub

    ''' <summary>The rows of a query on a database file, each its Columns' values joined by spaces (dates as yyyy-MM-dd).</summary>
    Public Shared Function Query(ByVal File As String, ByVal Columns As String, ByVal Sql As String, ByVal ParamArray Values() As Object) As List(Of String)
        Dim rows As New List(Of String)
        GDsn.MakeDsnAccess("GRideShiftMakerTests", File).Save(False)
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            Assert.True(db.Init("GRideShiftMakerTests") AndAlso db.ExecuteQueryWithParameters(Sql, rs, 0, Values), GBGlobal.GB.Error.ToString())
            Do While rs IsNot Nothing AndAlso Not rs.EOF
                rows.Add(String.Join(" ", Columns.Split(" "c).Select(Function(c) If(c.EndsWith("Date"), GBDate.ConvertDateFromSQL(rs.rdoColumns(c).Value).ToString("yyyy-MM-dd"), CStr(rs.rdoColumns(c).Value)))))
                rs.MoveNext()
            Loop
        End Using
        GDsn.GetDSN("GRideShiftMakerTests").Delete()
        Return rows
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Directory.Delete(Root, True)
    End Sub
End Class

Public Class GRideShiftMakerTests
    Implements IClassFixture(Of RideRuns)

    Private ReadOnly _runs As RideRuns

    Public Sub New(ByVal runs As RideRuns)
        _runs = runs
    End Sub

    Private Shared Function Day(ByVal Offset As Integer) As String
        Return Today.AddDays(Offset).ToString("yyyy-MM-dd")
    End Function

    <Fact>
    Public Sub RidesOfEachCardAndDayBecomeOneSaleAtThePriceOfTheirDate()
        Assert.Equal({Day(-2) & " 40 RIDEVAL", Day(-1) & " 55 RIDEVAL", Day(-2) & " 40 RIDEVAL", Day(-1) & " 55 RIDEVAL"}, _runs.Sales(0))
    End Sub

    <Fact>
    Public Sub StartDateMovesTheEarliestRideDateBack()
        Assert.Empty(_runs.Sales(1))
        Assert.Contains(Day(-3) & " 40 RIDEVAL", _runs.Sales(2))
    End Sub

    <Fact>
    Public Sub RideAlreadyInvoicedIsSkipped()
        ' The third run sees five rides of the two cards again (four days) and invoices only the new day.
        Assert.Single(_runs.Sales(2))
        Assert.Equal(5, RideRuns.Query(Path.Combine(_runs.Root, "DB", "1", "GInvoicing.MDB"), "PermissionId", "SELECT PermissionId FROM InvoiceRide").Count)
    End Sub

    <Fact>
    Public Sub AccDateSetsTheAccountingDate()
        Dim shift As String = Path.Combine(_runs.Root, "DB", "1", Today.AddDays(-1).ToString("yyyyMMdd"), "1-AUTO-ADJ--1.mdb")
        Assert.Equal({Day(-1)}, RideRuns.Query(shift, "AccountingDate", "SELECT AccountingDate FROM SCashState"))
    End Sub

    <Fact>
    Public Sub OperationsAreNumberedWithoutGapsAndPaymentsCarryNoTicketPrice()
        Dim shift As String = Path.Combine(_runs.Root, "DB", "1", Today.AddDays(-1).ToString("yyyyMMdd"), "1-AUTO-ADJ--1.mdb")
        Dim refs As List(Of String) = RideRuns.Query(shift, "InternalRef", "SELECT InternalRef FROM SOperation ORDER BY InternalRef")
        Assert.Equal(Enumerable.Range(1, refs.Count).Select(Function(i) CStr(i)), refs)
        Assert.Equal({"0", "0", "0", "0"}, RideRuns.Query(shift, "TicketPrice", "SELECT TicketPrice FROM SOperation WHERE OperationType = @p0", CInt(GSale.GDeclaration.EOperation.Payment)))
    End Sub

    <Fact>
    Public Sub CustomerWithoutRideContractIsSkipped()
        Assert.Contains("1.7HOTEL Hotel Alpina", _runs.Log)
        Assert.DoesNotContain("SCHOOL", _runs.Log)
    End Sub

    <Fact>
    Public Sub ShiftIsClosedAndLoadedIntoAccounting()
        Assert.False(File.Exists(Path.Combine(_runs.Root, "DB", "1", "1-AUTO-ADJ-.mdb")))
        Dim account As String = Path.Combine(_runs.Root, "DB", "1", "GAccount.MDB")
        Assert.Equal({Day(-1) & " 190"}, RideRuns.Query(account, "AccountingDate TurnOver", "SELECT AccountingDate, TurnOver FROM CashState WHERE UserCode = 'AUTO' AND AccountingDate < @p0", Today))
        Assert.Equal(4, RideRuns.Query(account, "Amount", "SELECT s.Amount FROM SaleOperation s INNER JOIN CashState c ON c.InternalRef = s.CashState_InternalRef WHERE c.UserCode = 'AUTO' AND c.AccountingDate < @p0", Today).Count)
    End Sub
End Class
