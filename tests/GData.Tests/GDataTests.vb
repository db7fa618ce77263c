
''' <summary>
''' A workstation of its own (registry folders, GData.ini as shipped, empty data folder) on which
''' GD.Init runs once, as the callers do (New GDGlobal().GD.Init()); then the data that the tests
''' read, through GData's classes, in GData.MDB (SQLite) and in the MariaDB database GData, between
''' which UseEngine switches GData's DSN.
''' </summary>
Public Class GDataFixture
    Implements IDisposable

    ''' <summary>
    ''' The DSN name written into the copied GData.ini; UseEngine rewrites this DSN to point at
    ''' either engine.
    ''' </summary>
    Private Const Dsn As String = "GDataTests"
    ''' <summary>
    ''' The names handed to PutAside along with the three path values: GData's own DSN, GSafe,
    ''' GDevice and the contract component DSNs.
    ''' </summary>
    Private ReadOnly _dsns() As String = {Dsn, "GSafe", "GDevice", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' A folder of its own for each fixture, named with the first 8 hex characters of a GUID and
    ''' deleted in Dispose.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "gdatatest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' GD is created when the field is initialized, before the constructor prepares the folders.
    ''' Init is called on it only later in the constructor.
    ''' </summary>
    Public ReadOnly GD As GGData = New GDGlobal().GD
    ''' <summary>
    ''' The Init result is kept rather than asserted, so the Init test can check it.
    ''' </summary>
    Public ReadOnly InitResult As Boolean
    Private ReadOnly _putAside As PutAside

    Public Sub New()
        ' PutAside is set up first in the constructor, so GD.Init and both seeds below run with
        ' the path values and DSNs it is given.
        _putAside = New PutAside(Root, {"G7Path", "GPath", "GLocalPath"}, _dsns)
        Directory.CreateDirectory(Path.Combine(Root, "ini"))
        ' No DB folder is made here. The Init test checks that GD.Init itself creates GData.MDB on
        ' this empty data folder.
        Directory.CreateDirectory(Path.Combine(Root, "Model", "ActionPad"))
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"))
        ' The GData entry of the Database section in the copy is pointed at the fixture's DSN.
        Call New GBasic.GConfig(Path.Combine(Root, "ini", "GData.ini")).WriteString("Database", "GData", Dsn)
        GBGlobal.GB.SetNoMsgBoxForError()
        ' Init runs once for the whole class; its result is stored, not asserted.
        InitResult = GD.Init()
        Assert.True(GD.RepairServices(), GBGlobal.GB.Error.ToString())
        ' The first seed goes to the SQLite file and includes the rights. GSafe is one store for
        ' both engines, so the MariaDB seed below leaves the rights out.
        Seed(True)
        ' Dropping the server database first keeps rows from an earlier run from making the
        ' seeding AddNew calls fail on duplicate keys.
        Using server As MySqlConnector.MySqlConnection = OpenServer(), command As New MySqlConnector.MySqlCommand("DROP DATABASE IF EXISTS GData", server)
            command.ExecuteNonQuery()
        End Using
        ' The DSN is switched to MariaDB for the second seed, then back to SQLite, which each test
        ' starts on.
        UseEngine(True)
        Seed(False)
        UseEngine(False)
    End Sub

    ''' <summary>GData's DSN: the MariaDB database GData (SQL Server DSN), or GData.MDB (Access DSN).</summary>
    Public Sub UseEngine(ByVal sqlServer As Boolean)
        ' The current connection is closed first, so the ConnectDB below opens the DSN just saved.
        GD.DisconnectDB()
        If sqlServer Then
            GDsn.MakeDsnSQLServer(Dsn, "(local)", "GData").Save(False)
        Else
            GDsn.MakeDsnAccess(Dsn, Path.Combine(Root, "DB", "GData.MDB")).Save(False)
        End If
        ' If ConnectDB fails, the GB error text becomes the assertion's message.
        Assert.True(GD.ConnectDB(), GBGlobal.GB.Error.ToString())
        ' MainCurrency gets a fresh object read from the engine now connected. The result of
        ' FindCurrency is not checked, so MainCurrency stays empty if currency 752 is missing
        ' there.
        GD.MainCurrency = New GCurrency
        GD.FindCurrency(New GBString("1"), New GBString("752"), GD.MainCurrency)
    End Sub

    ''' <summary>
    ''' Company 1 with a currency, a ticket and price group WINTER on calendar STAND (300 a day,
    ''' 380 in the holiday period); with the rights (GSafe, one store for both engines): profile
    ''' SELL allowed SSale only, cashier ANNA (password snow, whose calendar has a period now) and BOB (whose
    ''' calendar's only period ended last year).
    ''' </summary>
    Private Sub Seed(ByVal withRights As Boolean)
        Dim company As New GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        Assert.True(company.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim currency As New GCurrency With {.CurrencyType = GDeclaration.ECurrencyType.ECTIn}
        currency.CompanyCode.Value = "1" : currency.Code.Value = "752" : currency.CodeAlpha.Value = "kr" : currency.CodeIso.Value = "SEK"
        currency.Label.Value = "Krona" : currency.CFormat.Value = "0.00"
        currency.CurrencyPrecision.Value = 0.01 : currency.CashPrecision.Value = 0.01 : currency.BusinessRound.Value = 0.01
        Assert.True(currency.AddNew(True), GBGlobal.GB.Error.ToString())
        ' STAND defaults to LOW and has one HOL period from today+10 to today+20. So today prices
        ' at 300 and today+15 prices at 380, as the price-by-date test checks.
        AddCalendar("STAND", GDeclaration.ECalendarType.ECATPrice, "LOW", "HOL", Today.AddDays(10), Today.AddDays(20))
        AddTicket("SAJ")
        Dim winter As New GPriceGroup With {.PGType = GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GDeclaration.ECalendarType.ECATPrice}
        winter.CompanyCode.Value = "1" : winter.Code.Value = "WINTER" : winter.Label.Value = "Winter"
        winter.Calendar_CompanyCode.Value = "1" : winter.Calendar_Code.Value = "STAND"
        Assert.True(winter.AddNew(True), GBGlobal.GB.Error.ToString())
        ' One price for each period type of STAND, for ticket SAJ in currency 752: LOW gives 300
        ' and HOL gives 380.
        For Each entry As KeyValuePair(Of String, Double) In {New KeyValuePair(Of String, Double)("LOW", 300), New KeyValuePair(Of String, Double)("HOL", 380)}
            Dim price As New GPrice With {.Ticket_MinUnit = 1, .PeriodType_CalType = GDeclaration.ECalendarType.ECATPrice}
            price.CompanyCode.Value = "1" : price.PriceGroup_CompanyCode.Value = "1" : price.PriceGroup_Code.Value = "WINTER"
            price.Ticket_CompanyCode.Value = "1" : price.Ticket_Code.Value = "SAJ"
            price.PeriodType_CompanyCode.Value = "1" : price.PeriodType_cal.Value = "STAND" : price.PeriodType_Code.Value = entry.Key
            price.TCurrency_CompanyCode.Value = "1" : price.TCurrency_Code.Value = "752" : price.Price.Value = entry.Value
            Assert.True(price.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        ' The MariaDB seed stops here, because the rights below go to GSafe only once.
        If Not withRights Then Return
        Dim profile As New GSafe.GProfile
        profile.CompanyCode.Value = "1" : profile.Code.Value = "SELL" : profile.Label.Value = "Sales"
        Dim sale As New GSafe.GService
        ' SELL is linked to SSale alone, so Allow refuses any other service, such as SGDTicket.
        Assert.True(profile.AddNew(True) AndAlso GD.FindService(New GBString("SSale"), sale) AndAlso profile.LinkAutorisation(sale, True))
        ' ACT's period runs from 5 days ago to 25 days ahead, so it holds today and ANNA passes
        ' ValidateActivity. OLD's period began a year ago and lasted 30 days, so BOB fails it.
        AddCalendar("ACT", GDeclaration.ECalendarType.ECATPrice, "OFF", "WORK", Today.AddDays(-5), Today.AddDays(25))
        AddCalendar("OLD", GDeclaration.ECalendarType.ECATPrice, "OFF", "WORK", Today.AddYears(-1), Today.AddYears(-1).AddDays(30))
        For Each cashier As String() In {New String() {"ANNA", "ACT"}, New String() {"BOB", "OLD"}}
            Dim c As New GCashier
            ' The name equals the code, and both cashiers share the password snow.
            c.CompanyCode.Value = "1" : c.Code.Value = cashier(0) : c.Name.Value = cashier(0) : c.Password.Value = "snow"
            c.Profile_CompanyCode.Value = "1" : c.Profile_Code.Value = "SELL" : c.Valid.Value = True
            c.Calendar_CompanyCode.Value = "1" : c.Calendar_Code.Value = cashier(1) : c.Calendar_Type.Value = GDeclaration.ECalendarType.ECATPrice
            Assert.True(c.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
    End Sub

    ''' <summary>A calendar whose default period type is offPeak, with one period of type peak.</summary>
    Private Sub AddCalendar(ByVal code As String, ByVal type As GDeclaration.ECalendarType, ByVal offPeak As String, ByVal peak As String, ByVal start As Date, ByVal finish As Date)
        ' The calendar names its default period type before that type exists; the two period types
        ' are added right after it, and the period last, since it refers to the peak type.
        Dim calendar As New GCalendar With {.CType = type}
        calendar.CompanyCode.Value = "1" : calendar.Code.Value = code : calendar.Label.Value = code : calendar.PeriodType_Code.Value = offPeak
        Assert.True(calendar.AddNew(True), GBGlobal.GB.Error.ToString())
        For Each periodType As String In {offPeak, peak}
            Dim pt As New GPeriodType With {.Calendar_Type = type}
            pt.CompanyCode.Value = "1" : pt.Calendar_Code.Value = code : pt.Code.Value = periodType : pt.Label.Value = periodType
            Assert.True(pt.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        ' A single period of the peak type covers start to finish; dates outside it fall to the
        ' default type.
        Dim period As New GPeriod With {.Calendar_Type = type}
        period.CompanyCode.Value = "1" : period.Calendar_Code.Value = code : period.PeriodType_Code.Value = peak
        period.StartDate.Value = start : period.EndDate.Value = finish
        Assert.True(period.AddNew(True), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>Ticket code (one-letter product type, customer type and unit), label "Day pass".</summary>
    Public Function AddTicket(ByVal code As String) As GTicket
        ' The three letters of the code are split into product, customer type and unit, so SAJ
        ' gives S, A and J.
        Dim product As New GProductType With {.SortOrder = 1}
        product.CompanyCode.Value = "1" : product.Code.Value = code.Substring(0, 1) : product.Label.Value = "Lifts"
        Dim customer As New GCustomerType With {.SortOrder = 1}
        customer.CompanyCode.Value = "1" : customer.Code.Value = code.Substring(1, 1) : customer.Label.Value = "Adult"
        Dim unit As New GUnit With {.RefUnit = GDeclaration.ERefUnit.ERUDay}
        unit.CompanyCode.Value = "1" : unit.Code.Value = code.Substring(2, 1) : unit.Label.Value = "Day" : unit.NumberOfRefUnit.Value = 1
        ' These AddNew results are not asserted, so a letter that already exists from an earlier
        ' call still serves the ticket.
        product.AddNew(True) : customer.AddNew(True) : unit.AddNew(True)
        ' No Code is set on the ticket. The assertion after AddNew shows that AddNew builds it
        ' from the three letter codes, so S, A and J give SAJ. MaxUnit 2 makes units 1 and 2 of
        ' SAJ.
        Dim ticket As New GTicket With {.MinUnit = 1, .MaxUnit = 2, .TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket, .PriceMode = GDeclaration.ETicketPriceMode.ETPMAutomaticPrice}
        ticket.CompanyCode.Value = "1" : ticket.Label.Value = "Day pass"
        ticket.ProductType_CompanyCode.Value = "1" : ticket.ProductType_Code.Value = product.Code.Value
        ticket.CustomerType_CompanyCode.Value = "1" : ticket.CustomerType_Code.Value = customer.Code.Value
        ticket.Unit_CompanyCode.Value = "1" : ticket.Unit_Code.Value = unit.Code.Value
        Assert.True(ticket.AddNew(True), GBGlobal.GB.Error.ToString())
        Assert.Equal(code, ticket.Code.Value)
        Return ticket
    End Function

    ''' <summary>A session on the MariaDB server, as GBasic opens it (GBASIC_SQLSERVER, GBASIC_SQLUSER, GBASIC_SQLPASSWORD).</summary>
    Private Shared Function OpenServer() As MySqlConnector.MySqlConnection
        Dim server() As String = If(Environment.GetEnvironmentVariable("GBASIC_SQLSERVER"), "127.0.0.1").Split(":"c)
        Dim builder As New MySqlConnector.MySqlConnectionStringBuilder With {.Server = server(0), .UserID = If(Environment.GetEnvironmentVariable("GBASIC_SQLUSER"), "root"), .Password = If(Environment.GetEnvironmentVariable("GBASIC_SQLPASSWORD"), "")}
        ' The port is set only when one is given; a non-numeric port makes CUInt throw.
        If server.Length > 1 Then builder.Port = CUInt(server(1))
        Dim connection As New MySqlConnector.MySqlConnection(builder.ConnectionString)
        connection.Open()
        Return connection
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The connection is closed before PutAside is disposed and Root is deleted, so no
        ' connection is left on the files under Root.
        GD.DisconnectDB()
        _putAside.Dispose()
        Directory.Delete(Root, True)
    End Sub
End Class

''' <summary>
''' xUnit makes one GDataFixture for all tests of this class, including those of the partial class
''' in DuplicateCodeTests.
''' </summary>
Public Class GDataTests
    Implements IClassFixture(Of GDataFixture)

    Private ReadOnly _fixture As GDataFixture
    Private ReadOnly _company As New GBString("1")

    Public Sub New(ByVal fixture As GDataFixture)
        _fixture = fixture
        ' xUnit makes a new instance for each test, and this resets the DSN to SQLite, which a
        ' theory before it may have left on MariaDB.
        _fixture.UseEngine(False)
    End Sub

    <Fact>
    Public Sub Init_OnAnEmptyDataFolder_CreatesTheDatabaseFromTheSchema()
        Assert.True(_fixture.InitResult)
        ' Each table of the schema was made in the new GData.MDB (an SQLite file).
        Dim rs As GMDBResultSet = Nothing
        ' Tables are counted through sqlite_master, which works because GData.MDB is an SQLite
        ' file.
        Assert.True(_fixture.GD.ExecuteQueryWithResult("SELECT COUNT(*) AS N FROM sqlite_master WHERE type = 'table'", rs, 0))
        Assert.True(File.Exists(Path.Combine(_fixture.Root, "DB", "GData.MDB")))
        ' Splitting on "CREATE TABLE" gives one more piece than there are statements, hence the
        ' -1; three statements give four pieces and a count of 3.
        Assert.Equal(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "GData.sql")).Split({"CREATE TABLE"}, StringSplitOptions.None).Length - 1, CInt(rs.rdoColumns("N").Value))
    End Sub

    ''' <summary>GD.Init of a process that finds company 1 (all of GData's services; none names reservation contracts).</summary>
    <Fact>
    Public Sub Init_KeepsTheContractComponentsTheCompanyIsAllowed_AndDropsTheOthers()
        ' A new AppDomain with the same setup gives Init fresh shared state. The result comes back
        ' as a string through SetData and GetData.
        Dim domain As AppDomain = AppDomain.CreateDomain("Init", Nothing, AppDomain.CurrentDomain.SetupInformation)
        Try
            domain.DoCallBack(AddressOf InitInThisDomain)
            ' Init returned True; each slot of GetAllGDCComponents appears as its DSN, and "-"
            ' marks a slot that came back as Nothing.
            Assert.Equal("True GDCBlock GDCBedDay - GDCRide GDCComm", CStr(domain.GetData("result")))
        Finally
            ' Unloading in Finally keeps the domain from outliving a failed assertion.
            AppDomain.Unload(domain)
        End Try
    End Sub

    ''' <summary>
    ''' The method is Shared, so the DoCallBack delegate carries no test instance into the other
    ''' domain.
    ''' </summary>
    Private Shared Sub InitInThisDomain()
        Dim gd As GGData = New GDGlobal().GD
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim ok As Boolean = gd.Init()
        Dim kept As New List(Of String)
        For Each component As GAbstractGDCComponent In gd.GetAllGDCComponents()
            ' Nothing entries become "-", so the position of each slot stays visible in the joined
            ' string.
            kept.Add(If(component Is Nothing, "-", component.DSN))
        Next
        gd.DisconnectDB()
        ' Concatenating the Boolean with & writes True or False.
        AppDomain.CurrentDomain.SetData("result", ok & " " & String.Join(" ", kept))
    End Sub

    ''' <summary>GD.Init where the assembly GDCComm holds no GDCComm.GGDCComm, so CreateInstanceObject gives Nothing.</summary>
    <Fact>
    Public Sub Init_SkipsAContractComponentThatCannotBeCreated()
        ' The whole application folder is copied under Root\bin, except GDCComm.dll.
        Dim folder As String = Path.Combine(_fixture.Root, "bin"), setup As AppDomainSetup = AppDomain.CurrentDomain.SetupInformation
        For Each file As String In Directory.GetFiles(setup.ApplicationBase, "*", SearchOption.AllDirectories)
            ' The relative part of each path is kept, so base\DB\GData.ini becomes
            ' Root\bin\DB\GData.ini.
            Dim target As String = Path.Combine(folder, file.Substring(setup.ApplicationBase.Length).TrimStart(Path.DirectorySeparatorChar))
            Directory.CreateDirectory(Path.GetDirectoryName(target))
            If Path.GetFileName(file) <> "GDCComm.dll" Then IO.File.Copy(file, target)
        Next
        ' The new domain's base is the copy, so GDCComm.dll cannot be found there.
        setup.ApplicationBase = folder
        Dim domain As AppDomain = AppDomain.CreateDomain("Init", Nothing, setup)
        Try
            domain.DoCallBack(AddressOf InitWithAnEmptyGDCComm)
            ' The expected string matches the full Init case, except that the last slot is now
            ' "-", and Init still returns True.
            Assert.Equal("True GDCBlock GDCBedDay - GDCRide -", CStr(domain.GetData("result")))
        Finally
            AppDomain.Unload(domain)
        End Try
    End Sub

    Private Shared Sub InitWithAnEmptyGDCComm()
        ' When GDCComm cannot be found, the handler supplies an empty dynamic assembly of that
        ' name. It holds no GDCComm.GGDCComm type, so that component comes back as Nothing. The
        ' handler has to be added before Init runs.
        AddHandler AppDomain.CurrentDomain.AssemblyResolve, Function(sender, e) If(e.Name.StartsWith("GDCComm"), AppDomain.CurrentDomain.DefineDynamicAssembly(New Reflection.AssemblyName("GDCComm"), Reflection.Emit.AssemblyBuilderAccess.Run), Nothing)
        InitInThisDomain()
    End Sub

    <Fact>
    Public Sub CashierLogin_RightAndWrongPassword_AndActivityOutsideTheCalendar()
        Dim anna As New GCashier
        Assert.True(_fixture.GD.FindCashierAndAdministrator(_company, New GBString("ANNA"), New GBString("snow"), anna))
        ' ANNA's calendar ACT holds today, so the date, password and activity checks all pass.
        Assert.True(anna.ValidateDate() AndAlso anna.ValidatePassword(New GBString("snow")) AndAlso anna.ValidateActivity())
        Assert.False(anna.ValidatePassword(New GBString("rain")))
        Dim bob As New GCashier
        Assert.True(_fixture.GD.FindCashierAndAdministrator(_company, New GBString("BOB"), New GBString("snow"), bob))
        ' BOB is found with the right password, yet his activity is refused because OLD's only
        ' period is in the past.
        Assert.False(bob.ValidateActivity())
        ' GD.Connect refuses: without a lock key there is no cash desk type profile.
        Assert.False(_fixture.GD.Connect(_company, New GBString("ANNA"), New GBString("snow"), False, New GCashier, New GCashDesk))
    End Sub

    <Fact>
    Public Sub Allow_AServiceTheProfileHas_AndOneItLacks()
        Dim anna As New GCashier
        Assert.True(_fixture.GD.FindCashierAndAdministrator(_company, New GBString("ANNA"), New GBString("snow"), anna))
        ' SSale is the one service linked to profile SELL.
        Assert.True(anna.Allow("SSale"))
        Assert.False(anna.Allow("SGDTicket"))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub PriceByDate_PicksThePeriodThatHoldsTheDate(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim winter As New GPriceGroup, ticket As New GTicket, amount As New GBDouble
        Assert.True(_fixture.GD.FindPriceGroup(_company, New GBString("WINTER"), winter) AndAlso _fixture.GD.FindTicket(_company, New GBString("SAJ"), 1, ticket))
        ' Today lies in LOW, giving 300; today+15 lies in the HOL period (today+10 to today+20),
        ' giving 380.
        Assert.True(winter.FindPriceWithDate(ticket, 1, New GBString("752"), New GBDate(Today), amount, True))
        Assert.Equal(300.0, amount.Value)
        Assert.True(winter.FindPriceWithDate(ticket, 1, New GBString("752"), New GBDate(Today.AddDays(15)), amount, True))
        Assert.Equal(380.0, amount.Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Ticket_AddUpdateFindDelete(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        ' TCW gives product T, customer type C and unit W, letters not used by SAJ.
        Dim ticket As GTicket = _fixture.AddTicket("TCW")
        ticket.Label.Value = "Week pass"
        Assert.True(ticket.Update(True))
        Dim found As New GTicket
        Assert.True(_fixture.GD.FindTicket(_company, New GBString("TCW"), 1, found))
        Assert.Equal("Week pass", found.Label.Value)
        ' After Delete, FindTicket for TCW returns False.
        Assert.True(found.Delete(True, True))
        Assert.False(_fixture.GD.FindTicket(_company, New GBString("TCW"), 1, New GTicket))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub TicketPad_ListsThePageOfTheDeskView(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim page As DataTable = Nothing
        Dim count As Integer
        ' Both pad tests call ExtractAllTicket before the pad query on each engine.
        Assert.True(_fixture.GD.ExtractAllTicket(_company, False))
        ' The filter Day* matches the label "Day pass". A count of 2 is units 1 and 2 of SAJ, and
        ' each row's Id is FormatId of company, code and unit.
        Assert.True(_fixture.GD.UpdateTicketPadTable(_company, New GBString("00"), New Dictionary(Of String, GBString) From {{"Name", New GBString("Day*")}}, Nothing, Nothing, Nothing, New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), 1, page, count, Nothing), GBGlobal.GB.Error.ToString())
        Assert.Equal(2, count)
        Assert.Equal({GGBasic.FormatId(New GBString("1"), New GBString("SAJ"), 1), GGBasic.FormatId(New GBString("1"), New GBString("SAJ"), 2)}, From row As DataRow In page.Rows Select CStr(row("Id")))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub TicketPad_GivesThePageOfATicket(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Assert.True(_fixture.GD.ExtractAllTicket(_company, False))
        ' Unit 2 of SAJ is found on page 1.
        Assert.Equal(1, _fixture.GD.GetTicketsPadPage(_company, New GBString("00"), Nothing, Nothing, Nothing, Nothing, New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), GGBasic.FormatId(New GBString("1"), New GBString("SAJ"), 2), Nothing))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub PriceGroupPad_GivesThePageOfAPriceGroup(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim byLabel As New Dictionary(Of String, GBasic.GDeclaration.ESortDirection) From {{"Label", GBasic.GDeclaration.ESortDirection.Ascending}}
        ' Sorted by label, price group WINTER is found on page 1.
        Assert.Equal(1, _fixture.GD.GetPriceGroupsPadPage(_company, New GBString("00"), Nothing, byLabel, GGBasic.FormatId(New GBString("1"), New GBString("WINTER")), Nothing))
    End Sub

    <Fact>
    Public Sub Company_WithACodeThatIsNoNumber_IsRefused()
        Dim company As New GCompany
        company.Code.Value = "A1" : company.Name.Value = "Lodge"
        ' Code A1 is not a number, so AddNew refuses it; the numeric codes 1 and 2 are used
        ' everywhere else.
        Assert.False(company.AddNew(True))
    End Sub

    ''' <summary>Two in-currencies of company 1 at 2 and 3 to the euro (kept by company 9): an amount is divided by 2/3.</summary>
    <Fact>
    Public Sub ConvertRate_BetweenTwoInCurrencies_GoesThroughTheEuro()
        Dim euro As New GCurrency, krona As New GCurrency With {.CurrencyType = GDeclaration.ECurrencyType.ECTIn}, krone As New GCurrency With {.CurrencyType = GDeclaration.ECurrencyType.ECTIn}
        euro.CompanyCode.Value = "9" : euro.Code.Value = "978"
        krona.CompanyCode.Value = "1" : krona.Code.Value = "752"
        krone.CompanyCode.Value = "1" : krone.Code.Value = "208"
        ' The euro is 2 krona and 3 krone. The rate from krona to krone is therefore 2/3, and
        ' dividing by it turns 10 krona into 15 krone.
        Assert.True(euro.AddLinkExchangeRateIn(krona, New GBDouble(2), True) AndAlso euro.AddLinkExchangeRateIn(krone, New GBDouble(3), True))
        Dim kept As GCurrency = _fixture.GD.EuroCurrency, rate As New GBDouble
        ' EuroCurrency is swapped for this euro and put back in Finally, so other tests still see
        ' the fixture's own.
        _fixture.GD.EuroCurrency = euro
        Try
            Assert.True(krona.FindConvertRateIn(krone, rate))
        Finally
            _fixture.GD.EuroCurrency = kept
        End Try
        ' The rate is compared to 9 decimal places, since 2/3 has no exact double.
        Assert.Equal(2 / 3, rate.Value, 9)
    End Sub

    <Fact>
    Public Sub PriceGroupSortOrder_OfOneCompany_LeavesTheOtherCompanysOrder()
        Dim other As New GPriceGroup With {.PGType = GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GDeclaration.ECalendarType.ECATPrice, .SortOrder = 5}
        other.CompanyCode.Value = "2" : other.Code.Value = "AUTUMN" : other.Label.Value = "Autumn"
        other.Calendar_CompanyCode.Value = "1" : other.Calendar_Code.Value = "STAND"
        ' AUTUMN belongs to company 2 with SortOrder 5, on company 1's calendar STAND.
        Assert.True(other.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim winter As New GPriceGroup, found As New GPriceGroup
        Assert.True(_fixture.GD.FindPriceGroup(_company, New GBString("WINTER"), winter))
        ' Only company 1's list is renumbered, and AUTUMN must keep its 5.
        Assert.True(_fixture.GD.UpdatePriceGroupSortOrder(New List(Of GPriceGroup) From {winter}, True))
        Assert.True(_fixture.GD.FindPriceGroup(New GBString("2"), New GBString("AUTUMN"), found))
        Assert.Equal(5, CInt(found.SortOrder))
    End Sub

    ''' <summary>Ticket SAJ in groups SKI1 and SKI2 of type PASS, which is made exclusive after the links.</summary>
    <Fact>
    Public Sub ExclusiveGroup_IsNotSavedWhileATicketIsInAnotherGroupOfItsType()
        Dim pass As New GGroupType
        pass.Code.Value = "PASS" : pass.Label.Value = "Passes"
        Assert.True(pass.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim ticket As New GTicket, groups As New List(Of GGroup)
        Assert.True(_fixture.GD.FindTicket(_company, New GBString("SAJ"), 1, ticket))
        For Each code As String In {"SKI1", "SKI2"}
            Dim g As New GGroup
            g.CompanyCode.Value = "1" : g.GroupType_Code.Value = "PASS" : g.Code.Value = code : g.Label.Value = code
            Assert.True(g.AddNew(True) AndAlso g.LinkTicket(ticket, True), GBGlobal.GB.Error.ToString())
            groups.Add(g)
        Next
        ' Exclusive is set only after both links exist, and the type itself still saves. Saving
        ' SKI1 is then refused until SAJ leaves SKI2.
        pass.Exclusive.Value = True
        Assert.True(pass.Update(True), GBGlobal.GB.Error.ToString())
        Assert.False(groups(0).Update(True))
        Assert.True(groups(1).UnLinkTicket(ticket, True))
        Assert.True(groups(0).Update(True), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>Ticket SAJ (units 1 to 2) in group ALPINE of type STAT, looked up by its usage 2.</summary>
    <Fact>
    Public Sub GroupFromTicket_FindsTheGroupOfATicketWhoseRangeHoldsTheUsage()
        Dim stat As New GGroupType, group As New GGroup, ticket As New GTicket
        stat.Code.Value = "STAT" : stat.Label.Value = "Statistics"
        group.CompanyCode.Value = "1" : group.GroupType_Code.Value = "STAT" : group.Code.Value = "ALPINE" : group.Label.Value = "Alpine"
        Assert.True(stat.AddNew(True) AndAlso _fixture.GD.FindTicket(_company, New GBString("SAJ"), 1, ticket) AndAlso group.AddNew(True) AndAlso group.LinkTicket(ticket, True), GBGlobal.GB.Error.ToString())
        ' Usage 2 falls within SAJ's units 1 to 2, so ALPINE is the one STAT group found.
        Assert.Equal({"ALPINE"}, From g As GGroup In _fixture.GD.GetGroupFromTicket(New GTicketCodeUsage("1", "SAJ", 2), GDeclaration.EGroupTypeCode.EGTCSTAT) Select g.Code.Value)
    End Sub

    ''' <summary>Groups TOUR of type AREA in companies 1 and 2, each linked to ticket SAJ by a link that the other company owns.</summary>
    <Fact>
    Public Sub DeletedGroup_TakesAllItsLinks_AndLeavesTheLinksOfAnotherCompanysGroupOfItsCode()
        Dim area As New GGroupType, ticket As New GTicket, groups As New List(Of GGroup)
        area.Code.Value = "AREA" : area.Label.Value = "Areas"
        Assert.True(area.AddNew(True) AndAlso _fixture.GD.FindTicket(_company, New GBString("SAJ"), 1, ticket), GBGlobal.GB.Error.ToString())
        For Each company As String In {"1", "2"}
            Dim g As New GGroup
            g.CompanyCode.Value = company : g.GroupType_Code.Value = "AREA" : g.Code.Value = "TOUR" : g.Label.Value = "Tour"
            ' The third argument gives the link to the other company: company 1's group gets a
            ' link owned by 2, and company 2's group one owned by 1.
            Assert.True(g.AddNew(True) AndAlso g.LinkTicket(ticket, True, If(company = "1", "2", "1")), GBGlobal.GB.Error.ToString())
            groups.Add(g)
        Next
        ' Deleting company 1's TOUR removes its link even though company 2 owns it. Company 2's
        ' TOUR, of the same code, keeps its link.
        Assert.True(groups(0).Delete(True), GBGlobal.GB.Error.ToString())
        Assert.False(groups(0).FindLinkTicket(ticket))
        Assert.True(groups(1).FindLinkTicket(ticket), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>Calendars SHOW of type show in companies 1 and 2.</summary>
    <Fact>
    Public Sub AllCalendarsOfAType_ListTheSameCodeOfTwoCompanies()
        For Each company As String In {"1", "2"}
            Dim calendar As New GCalendar With {.CType = GDeclaration.ECalendarType.ECATShow}
            calendar.CompanyCode.Value = company : calendar.Code.Value = "SHOW" : calendar.Label.Value = "Shows" : calendar.PeriodType_Code.Value = "EVE"
            Assert.True(calendar.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        ' The results are sorted by company, so the order FindAllCalendar gives does not matter.
        Assert.Equal({"1", "2"}, From c As GCalendar In _fixture.GD.FindAllCalendar(GDeclaration.ECalendarType.ECATShow) Order By c.CompanyCode.Value Select c.CompanyCode.Value)
    End Sub

    ''' <summary>Sequential paper ROLL in stock from 1 to 100; model FRONT is given 500 to 600, then 10 to 50.</summary>
    <Fact>
    Public Sub SequentialPaper_WithAnAssignedRangeOutOfStock_IsNotCovered_ThoughALaterOneIs()
        Dim roll As New GPaper, front As New GCashDeskModel
        roll.CompanyCode.Value = "1" : roll.Code.Value = "ROLL" : roll.Label.Value = "Roll" : roll.SequentialPaper.Value = True
        front.CompanyCode.Value = "1" : front.Code.Value = "FRONT" : front.Label.Value = "Front desk"
        ' Stock is 1 to 100, a count of 100. The model is given 500 to 600 (101 tickets) and then
        ' 10 to 50 (41), counts that include both ends.
        Assert.True(roll.LinkStock(New GBDate(Today), 1, 100, 100, True) AndAlso front.LinkPaper(New GBDate(Today), 500, 600, 101, roll, True) AndAlso front.LinkPaper(New GBDate(Today), 10, 50, 41, roll, True), GBGlobal.GB.Error.ToString())
        ' The first range lies outside the stock, so the test fails even though 10 to 50 fits.
        Assert.False(_fixture.GD.TestCashDeskModelPaper(_company, roll, front, False))
    End Sub

    <Fact>
    Public Sub LinearContract_WithALabelButNoTicket_IsRefusedForTheMissingTicket()
        Dim contract As New GPaylaterLinearContract
        contract.CompanyCode.Value = "1" : contract.Code.Value = "RIDES" : contract.Label.Value = "Pay per ride"
        ' The label is given but no ticket, so AddNew refuses the contract.
        Assert.False(contract.AddNew(True))
        ' Message 3 of the contract's domain: EMandatoryTicket (2 is EMandatoryLabel).
        Assert.Equal(3, GBGlobal.GB.Error.Number)
    End Sub

    ''' <summary>Contract customer BLK with a block contract, while GD.Init (run before company 1 had its rights) dropped the block component.</summary>
    <Fact>
    Public Sub PriceGroupsOfAContractCustomer_WhoseContractComponentIsNotLoaded_AreListed()
        ' A block contract customer; the block component was dropped by GD.Init, which ran before
        ' company 1 had its rights.
        Dim customer As New GContractCustomer With {.ContractType = GDeclaration.EContractCUType.ECCUTBlockContract}
        customer.CompanyCode.Value = "1" : customer.Code.Value = "BLK" : customer.Name.Value = "Tour operator" : customer.Contract_Code.Value = "B1"
        Assert.True(customer.AddNew(True), GBGlobal.GB.Error.ToString())
        ' Only the query's success is checked; no result set is asked for.
        Assert.True(_fixture.GD.ExecuteQueryWithResult(_fixture.GD.MakeReqPriceGroupOfContractCustomer(_company, New GBString("BLK")), Nothing, 0), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>Supplier price group RIDER; contract customer RID with a ride contract, and a customer code that does not exist.</summary>
    <Fact>
    Public Sub PriceGroupsOfARideContractCustomer_AreListed_AndAnUnknownCustomerGetsNoQuery()
        Dim rider As New GPriceGroup With {.PGType = GDeclaration.EPriceGroupType.EPGTSupplier, .Calendar_Type = GDeclaration.ECalendarType.ECATPrice}
        rider.CompanyCode.Value = "1" : rider.Code.Value = "RIDER" : rider.Label.Value = "Rides"
        rider.Calendar_CompanyCode.Value = "1" : rider.Calendar_Code.Value = "STAND"
        Dim customer As New GContractCustomer With {.ContractType = GDeclaration.EContractCUType.ECCUTRideContract}
        customer.CompanyCode.Value = "1" : customer.Code.Value = "RID" : customer.Name.Value = "Ski school" : customer.Contract_Code.Value = "R1"
        Assert.True(rider.AddNew(True) AndAlso customer.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim rs As GMDBResultSet = Nothing
        Assert.True(_fixture.GD.ExecuteQueryWithResult(_fixture.GD.MakeReqPriceGroupOfContractCustomer(_company, New GBString("RID")), rs, 0), GBGlobal.GB.Error.ToString())
        ' CCode of the first row is the supplier price group RIDER.
        Assert.Equal("RIDER", CStr(rs.rdoColumns("CCode").Value))
        ' For an unknown customer no query is built, and an empty string comes back.
        Assert.Equal("", _fixture.GD.MakeReqPriceGroupOfContractCustomer(_company, New GBString("NOBODY")))
    End Sub

    <Fact>
    Public Sub CodeGenerator_GivesTheNextFreeCode()
        Dim company As New GCompany
        Dim taken As New GPriceGroup With {.PGType = GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GDeclaration.ECalendarType.ECATPrice}
        ' Code 00001 is taken before the generator runs.
        taken.CompanyCode.Value = "1" : taken.Code.Value = "00001" : taken.Label.Value = "Spring"
        taken.Calendar_CompanyCode.Value = "1" : taken.Calendar_Code.Value = "STAND"
        Assert.True(taken.AddNew(True) AndAlso _fixture.GD.FindCompany(_company, company))
        Dim first As String = "", second As String = ""
        ' The first call gives 00000. The second call does not repeat it, though 00000 was never
        ' saved, and skips the taken 00001 to give 00002.
        Assert.True(GCodeGenerator.GetNextPriceGroupCode(company, first) AndAlso GCodeGenerator.GetNextPriceGroupCode(company, second))
        Assert.Equal("00000", first)
        Assert.Equal("00002", second)
    End Sub
End Class
