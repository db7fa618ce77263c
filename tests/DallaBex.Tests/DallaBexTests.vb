Imports DallaBex
Imports DallaBex.GDeclaration

''' <summary>
''' A workstation of its own (registry folders, GData.ini and DallaBex.ini as shipped, the model
''' database) on which GGC.Init runs once, as the callers do; UseEngine points DallaBex's DSN at
''' DallaBex.MDB (SQLite) or at the MariaDB database DallaBex.
''' </summary>
Public Class DallaBexFixture
    Implements IDisposable

    Public Const Dsn As String = "DallaBexTests"
    ''' <summary>
    ''' DSN names handed to PutAside together with the three registry folder keys; the fixture keeps
    ''' the PutAside until Dispose.
    ''' </summary>
    Private ReadOnly _dsns() As String = {Dsn, Dsn & "Local", "GData", "GSafe", "GDevice", "GGQuery", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' The first 8 hex digits of a new GUID give each fixture its own temp folder, so runs do not
    ''' share files; Dispose deletes it.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "dallabextest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' The single GDallaBex every test goes through; UseEngine reconnects this same instance, so
    ''' its state carries from one test to the next.
    ''' </summary>
    Public ReadOnly GGC As GDallaBex = New GGCGlobal().GGC
    Private ReadOnly _putAside As PutAside

    ''' <summary>
    ''' Order matters: the settings are put aside first, then the workstation folders and ini files
    ''' are laid out, the MariaDB database is dropped, and only then does Init run, first before any
    ''' UseEngine call and then again on the SQL Server DSN.
    ''' </summary>
    Public Sub New()
        _putAside = New PutAside(Root, {"G7Path", "GPath", "GLocalPath"}, _dsns)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' ModelDB receives the model database copied below; Model\ActionPad is only created,
        ' empty.
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(Root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(Root, "ModelDB", "DallaBex.mdb"))
        ' The two WriteString calls run after the copy on the next line, so they edit the shipped
        ' DallaBex.ini in place.
        Dim ini As New GBasic.GConfig(Path.Combine(Root, "LocalIni", "DallaBex.ini"))
        File.Copy(Path.Combine(bin, "DallaBex.ini"), Path.Combine(Root, "LocalIni", "DallaBex.ini"))
        ' Points DallaBex's main and local database entries at the fixture's own DSNs.
        ini.WriteString("Database", "DallaBex", Dsn)
        ini.WriteString("LocalDatabase", "DallaBexLocal", Dsn & "Local")
        ' The SQL Server run starts with no database DallaBex from an earlier run; the connection
        ' and command are disposed by the Using.
        Using server As MySqlConnector.MySqlConnection = OpenServer(), command As New MySqlConnector.MySqlCommand("DROP DATABASE IF EXISTS DallaBex", server)
            command.ExecuteNonQuery()
        End Using
        ' With message boxes off, errors surface as False returns and in GB.Error, which every
        ' assertion message prints.
        GBGlobal.GB.SetNoMsgBoxForError()
        ' Init on each engine, as a program that starts on it (Init seeds the list criteria).
        Assert.True(GGC.Init(False, "DallaBex.Tests"), GBGlobal.GB.Error.ToString())
        ' From here the fixture is on MariaDB; FalseInitOK comes between the two Init calls so
        ' that Init runs again for this engine.
        UseEngine(True)
        GGC.FalseInitOK()
        Assert.True(GGC.Init(False, "DallaBex.Tests"), GBGlobal.GB.Error.ToString())
        ' GData's list of contract-customer types, which a new company gets: the clients view reads it.
        Dim types As New GData.GInfoList With {.Type = GData.GDeclaration.EInfoListType.ESysContractCustomerType}
        types.CompanyCode.Value = "1" : types.Code.Value = "CCTYP" : types.Label.Value = "Types"
        Assert.True(types.AddNew(True), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>DallaBex's DSN: the MariaDB database DallaBex (SQL Server DSN), or DallaBex.MDB (Access DSN).</summary>
    Public Sub UseEngine(ByVal sqlServer As Boolean)
        GGC.DisconnectDB()
        If sqlServer Then
            ' Server "(local)" and database DallaBex; DBInfo later reports this pair as "(local)
            ' (DallaBex)".
            GDsn.MakeDsnSQLServer(Dsn, "(local)", "DallaBex").Save(False)
        Else
            GDsn.MakeDsnAccess(Dsn, Path.Combine(Root, "DB", "DallaBex.MDB")).Save(False)
        End If
        Assert.True(GGC.ConnectDB(), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>A customer of company 1 with a card, saved.</summary>
    Public Function AddClient(ByVal code As String, ByVal name As String, Optional ByVal card As String = Nothing) As GClient
        ' Always company 1, which matches the tests' _company. With a card, AddCard saves it with
        ' no main serial.
        Dim client As New GClient
        client.CompanyCode.Value = "1" : client.Code.Value = code : client.Name.Value = name
        Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        If card IsNot Nothing Then AddCard(code, card)
        Return client
    End Function

    ''' <summary>
    ''' Saves a valid card delivered today for a company 1 customer. A non-empty mainSerial ties
    ''' this card to an earlier serial; the blocked-card test uses it to add a second card under the
    ''' first one's serial.
    ''' </summary>
    Public Function AddCard(ByVal client As String, ByVal serial As String, Optional ByVal mainSerial As String = "") As GBadgeHisto
        Dim badge As New GBadgeHisto
        badge.CompanyCode.Value = "1" : badge.Client_Code.Value = client : badge.NumBadge.Value = serial : badge.Main_NumBadge.Value = mainSerial
        badge.Valid.Value = True : badge.DeliveryDate.Value = Today
        Assert.True(badge.AddNew(True), GBGlobal.GB.Error.ToString())
        Return badge
    End Function

    Private Shared Function OpenServer() As MySqlConnector.MySqlConnection
        Dim server() As String = If(Environment.GetEnvironmentVariable("GBASIC_SQLSERVER"), "127.0.0.1").Split(":"c)
        Dim builder As New MySqlConnector.MySqlConnectionStringBuilder With {.Server = server(0), .UserID = If(Environment.GetEnvironmentVariable("GBASIC_SQLUSER"), "root"), .Password = If(Environment.GetEnvironmentVariable("GBASIC_SQLPASSWORD"), "")}
        If server.Length > 1 Then builder.Port = CUInt(server(1))
        Dim connection As New MySqlConnector.MySqlConnection(builder.ConnectionString)
        connection.Open()
        Return connection
    End Function

    ''' <summary>
    ''' Both DallaBex's and GData's connections are closed before the folder holding DallaBex.MDB is
    ''' deleted. The settings come back through PutAside. An IOException from the delete is
    ''' swallowed, so a file still held does not fail the run.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GGC.DisconnectDB()
        Call New GData.GDGlobal().GD.DisconnectDB()
        _putAside.Dispose()
        Try
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' IClassFixture shares one DallaBexFixture across every test here, and rows persist between tests,
''' so each test uses its own codes or company. xUnit builds a new instance per test, so a Fact that
''' never calls UseEngine runs on Access.
''' </summary>
Public Class DallaBexTests
    Implements IClassFixture(Of DallaBexFixture)

    Private ReadOnly _fixture As DallaBexFixture
    ''' <summary>
    ''' Company "1", the company AddClient and AddCard write to.
    ''' </summary>
    Private ReadOnly _company As New GBString("1")

    Public Sub New(ByVal fixture As DallaBexFixture)
        _fixture = fixture
        _fixture.UseEngine(False)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Customer_AddUpdateFindDelete_TakesItsCardsWithIt(ByVal sqlServer As Boolean)
        ' Each engine has its own database, so both runs can reuse the same codes.
        _fixture.UseEngine(sqlServer)
        Dim client As GClient = _fixture.AddClient("210000001", "Dupont", "2100")
        client.SurName.Value = "Jeanne"
        Assert.True(client.Update(True), GBGlobal.GB.Error.ToString())
        Dim found As New GClient
        ' FindClient fills found from the database rather than reusing client, so the updated
        ' surname proves the Update was stored.
        Assert.True(_fixture.GGC.FindClient(_company, client.Code, found))
        Assert.Equal("Dupont Jeanne", found.Name.Value & " " & found.SurName.Value)
        Assert.True(found.Delete(True), GBGlobal.GB.Error.ToString())
        Assert.False(_fixture.GGC.FindClient(_company, client.Code, New GClient))
        ' The card added with the customer is gone too: deleting the customer removed its card
        ' history.
        Assert.False(_fixture.GGC.FindBadgeHistoFromSerialNumber(_company, New GBString("2100"), False, New GBadgeHisto))
    End Sub

    <Fact>
    Public Sub Family_HeadAndMembers()
        ' Head and child share a name but have distinct codes; the family code reuses the head's
        ' code.
        Dim head As GClient = _fixture.AddClient("230000001", "Roux")
        Dim child As GClient = _fixture.AddClient("230000002", "Roux")
        Dim family As New GFamily
        family.CompanyCode.Value = "1" : family.Code.Value = "230000001" : family.Label.Value = "Roux"
        Assert.True(family.AddNew(True), GBGlobal.GB.Error.ToString())
        For Each client As GClient In {head, child}
            Dim member As New GMember
            member.CompanyCode.Value = "1" : member.Family_Code.Value = family.Code.Value : member.Client_Code.Value = client.Code.Value
            ' Reference comparison: only the head's membership is flagged as chef.
            member.FamilyChef.Value = client Is head
            Assert.True(member.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        Dim chef As New GClient
        ' FindOneFamilyChef resolves the chef through the memberships, and FindFamilyFromClient
        ' goes from the child's membership back to the family.
        Assert.True(_fixture.GGC.FindOneFamilyChef(_company, family.Code, chef))
        Assert.Equal(head.Code.Value, chef.Code.Value)
        Assert.False(_fixture.GGC.IsFamilyChef(_company, family.Code, child.Code))
        Dim found As New GFamily
        Assert.True(_fixture.GGC.FindFamilyFromClient(_company, child.Code, found))
        Assert.Equal(family.Code.Value, found.Code.Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub BlockedCard_IsNoLongerValid_AndACloneIsKnown(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        ' Codes and serials differ by engine; 2401 (or 2402) is the first card.
        Dim client As GClient = _fixture.AddClient(If(sqlServer, "240000002", "240000001"), "Blanc", If(sqlServer, "2402", "2401"))
        ' Second card, 2411 (or 2412), whose main serial is the first card.
        _fixture.AddCard(client.Code.Value, If(sqlServer, "2412", "2411"), If(sqlServer, "2402", "2401"))
        Dim serial As New GBString(If(sqlServer, "2402", "2401"))
        ' Blocks the first serial today with cause LOST.
        Assert.True(_fixture.GGC.BadgeBlocked(_company, serial, New GBDate(Today), New GBString("LOST"), New GBBoolean(True), True), GBGlobal.GB.Error.ToString())
        Dim blocked As New GBadgeHisto
        Assert.True(_fixture.GGC.FindLastBadgeHistoBlocked(_company, client.Code, blocked))
        Assert.Equal("LOST", blocked.Cause_ListCode.Value)
        ' The True argument makes the blocked serial unfindable, unlike the False lookups
        ' elsewhere that still find cards.
        Assert.False(_fixture.GGC.FindBadgeHistoFromSerialNumber(_company, serial, True, New GBadgeHisto))
        ' The blocked serial counts as a clone for this customer, while 9999, never issued, does
        ' not.
        Assert.True(_fixture.GGC.IsClone(_company, client.Code, serial))
        Assert.False(_fixture.GGC.IsClone(_company, client.Code, New GBString("9999")))
    End Sub

    <Fact>
    Public Sub CardUpdate_KeepsTheStoredCreationDate()
        _fixture.AddClient("240000011", "Faure", "2421")
        Dim created As New GBDate(Today.AddDays(-30))
        ' Backdates the stored creation date by raw SQL, formatted for the current BaseType, so a
        ' rewrite by Update would show up as a changed date.
        Assert.True(_fixture.GGC.ExecuteQuery("UPDATE BadgeHisto SET CreationDate=" & created.DateTimeVBtoSQL(_fixture.GGC.BaseType) & " WHERE NumBadge='2421'"))
        Dim badge As New GBadgeHisto
        Assert.True(_fixture.GGC.FindBadgeHistoFromSerialNumber(_company, New GBString("2421"), False, badge))
        ' As frmBadgeBlocked does: the card is blocked through Update.
        badge.Valid.Value = False : badge.Cause_ListCode.Value = "LOST"
        Assert.True(badge.Update(True), GBGlobal.GB.Error.ToString())
        Dim stored As New GBadgeHisto
        Assert.True(_fixture.GGC.FindBadgeHistoFromSerialNumber(_company, New GBString("2421"), False, stored))
        ' Both cause and creation date are joined into one string so a single assertion checks
        ' both.
        Assert.Equal("LOST " & created.Value, stored.Cause_ListCode.Value & " " & stored.CreationDate.Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ClientFromOperationDate_IsTheCardHolder_AndNobodyAfterItsCauseDate(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        _fixture.AddClient("240000021", "Lucas", "2431")
        Dim holder As New GBString
        ' With the card held since today, an operation now finds its customer.
        Assert.True(_fixture.GGC.FindClientFromOperationDate(_company, New GBString("2431"), New GBDate(Now), holder))
        Assert.Equal("240000021", holder.Value)
        ' Its cause date before the operation's: nobody held it then.
        Assert.True(_fixture.GGC.ExecuteQuery("UPDATE BadgeHisto SET CauseDate=" & New GBDate(Today.AddDays(-1)).DateTimeVBtoSQL(_fixture.GGC.BaseType) & " WHERE NumBadge='2431'"))
        ' The call still returns True when nobody held the card; the answer is the empty holder.
        Assert.True(_fixture.GGC.FindClientFromOperationDate(_company, New GBString("2431"), New GBDate(Now), holder))
        Assert.Equal("", holder.Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Miles_AmountBeforeADate_LeavesOutLaterCredits(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim client As GClient = _fixture.AddClient("250000001", "Petit")
        ' The cashier is only filled in memory, with company 1 and code ANNA, and is never saved.
        Dim cashier As New GData.GCashier
        cashier.CompanyCode.Value = "1" : cashier.Code.Value = "ANNA"
        Dim old As New GMileHisto(client, cashier, "Old", 100)
        ' InsertDate is set before Add so that the 100 miles are dated ten days back.
        old.InsertDate.Value = Today.AddDays(-10)
        Assert.True(old.Add(True), GBGlobal.GB.Error.ToString())
        Assert.True(New GMileHisto(client, cashier, "New", 40).Add(True), GBGlobal.GB.Error.ToString())
        ' Cutoff yesterday: the 100 dated ten days ago count and today's 40 do not, so 100; with
        ' no cutoff it is 100 + 40 = 140.
        Assert.Equal(100, client.GetMilesAmountBeforeDate(New GBDate(Today.AddDays(-1))))
        Assert.Equal(140, client.GetMilesAmount())
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub TotalClients_OfAFamily_CountsItsMembers_OrWithTheMilesLimitationEachClientWithMilesOnce(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim cashier As New GData.GCashier
        ' Company 5 keeps these counts apart from the company 1 customers of the other tests.
        cashier.CompanyCode.Value = "5" : cashier.Code.Value = "ANNA"
        Dim client As New GClient
        client.CompanyCode.Value = "5" : client.Code.Value = "250000011" : client.Name.Value = "Mercier"
        Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        Assert.True(New GMileHisto(client, cashier, "First", 10).Add(True) AndAlso New GMileHisto(client, cashier, "Second", 20).Add(True), GBGlobal.GB.Error.ToString())
        Dim withoutMiles As New GClient
        withoutMiles.CompanyCode.Value = "5" : withoutMiles.Code.Value = "250000012" : withoutMiles.Name.Value = "Mercier"
        Assert.True(withoutMiles.AddNew(True), GBGlobal.GB.Error.ToString())
        ' With the miles limitation on, the customer's two mile entries (10 and 20) still count it
        ' once.
        Assert.Equal(1, _fixture.GGC.GetTotalClientsNumber(New GBString("5"), New GCodeAndCompany("250000011", "5"), True))
        Dim family As New GFamily
        family.CompanyCode.Value = "5" : family.Code.Value = "250000012" : family.Label.Value = "Mercier"
        Dim member As New GMember
        member.CompanyCode.Value = "5" : member.Family_Code.Value = family.Code.Value : member.Client_Code.Value = withoutMiles.Code.Value : member.FamilyChef.Value = True
        Assert.True(family.AddNew(True) AndAlso member.AddNew(True), GBGlobal.GB.Error.ToString())
        ' Family 250000012 has one member, the customer without miles, so without the limitation
        ' the count is its one member.
        Assert.Equal(1, _fixture.GGC.GetTotalClientsNumber(New GBString("5"), New GCodeAndCompany("250000012", "5"), False))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Totals_OfOrdersAndPayments_AndTheSaleBalance(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim client As GClient = _fixture.AddClient("260000001", "Moreau")
        Dim order As New GOrder
        order.CompanyCode.Value = "1" : order.Code.Value = "260000001" : order.Client_Code.Value = client.Code.Value : order.OrderDate.Value = Today
        Assert.True(order.AddNew(True), GBGlobal.GB.Error.ToString())
        ' Each pair is an amount and the days until the line's end of validity: 45.0 ending in 2
        ' days and 30.0 ending in 40 days.
        For Each line As Object() In {New Object() {45.0, 2}, New Object() {30.0, 40}}
            Dim sale As New GSOOrder
            ' Every sale line gets a fresh InternalRef from GB.
            sale.CompanyCode.Value = "1" : sale.InternalRef = GBGlobal.GB.InternalRef()
            sale.OrderCompanyCode.Value = "1" : sale.Order_Code.Value = order.Code.Value
            sale.ClientCompanyCode.Value = "1" : sale.Client_Code.Value = client.Code.Value
            sale.Amount.Value = line(0) : sale.EndValidityDate.Value = Today.AddDays(line(1))
            Assert.True(sale.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        ' Writes the sum of the lines, 45 + 30 = 75, into TotalAmount, which Update then stores.
        Assert.True(order.CalculateTotalAmount(order.TotalAmount))
        Assert.True(order.Update(True), GBGlobal.GB.Error.ToString())
        Dim payment As New GPaymentOrder
        payment.CompanyCode.Value = "1" : payment.Code.Value = "260000001" : payment.Client_Code.Value = client.Code.Value : payment.Amount.Value = 50
        Assert.True(payment.AddNew(True), GBGlobal.GB.Error.ToString())
        ' An order and a payment of another company's customer with the same code are not counted.
        Dim other As New GOrder
        other.CompanyCode.Value = "2" : other.Code.Value = "260000002" : other.Client_Code.Value = client.Code.Value : other.TotalAmount.Value = 20
        Dim otherPayment As New GPaymentOrder
        otherPayment.CompanyCode.Value = "2" : otherPayment.Code.Value = "260000002" : otherPayment.Client_Code.Value = client.Code.Value : otherPayment.Amount.Value = 20
        Assert.True(other.AddNew(True) AndAlso otherPayment.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim orders As New GBDouble, payments As New GBDouble
        ' Only company 1 rows count: orders 75 and payments 50, leaving out company 2's 20 and 20.
        Assert.True(_fixture.GGC.GetOrderTotal(client, False, orders) AndAlso _fixture.GGC.GetPaymentTotal(client, False, payments))
        Assert.Equal("75 50", orders.Value & " " & payments.Value)
        ' With the date a week out, the 45.0 line ends before it and the 30.0 line after it; the
        ' balance expected is 45.0.
        Assert.Equal(45.0, _fixture.GGC.CalculateSaleBalance(client, EOrderWorkTable.EOWTCurrent, New GBDate(Today.AddDays(7))).Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub OrdersPad_SortedByOrderDateOrAmount_GivesThePageOfAnOrder(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim company As New GBString("6")
        ' The labels that the orders view joins: GData's (cash desk models, customers) and the default currency.
        Assert.True(_fixture.GGC.CopyInfoLabel(company), GBGlobal.GB.Error.ToString())
        ' A default currency row with company ' ' and code '*', for the orders view to join.
        Assert.True(_fixture.GGC.ExecuteQuery("INSERT INTO tmpCurrency (CompanyCode,Code,CodeAlpha,Format) VALUES (' ','*','EUR','0.00')"))
        Dim client As New GClient
        client.CompanyCode.Value = "6" : client.Code.Value = "330000001" : client.Name.Value = "Lambert"
        Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        ' 51 orders, one a day, the older the dearer: the oldest is the 51st, on page 2, when the newest
        ' come first, and so is the newest when the dearest come first.
        For day As Integer = 1 To 51
            Dim order As New GOrder
            ' Day d gives code 330000000 + d, date today minus d and amount d, so order 330000051
            ' is the oldest and dearest, and order 330000001 is the newest and cheapest.
            order.CompanyCode.Value = "6" : order.Code.Value = (330000000 + day).ToString() : order.Client_Code.Value = client.Code.Value
            order.OrderDate.Value = Today.AddDays(-day) : order.SaleCashDeskModel.Value = "*" : order.TotalAmount.Value = day
            Assert.True(order.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        Dim sort As New Dictionary(Of String, GBasic.GDeclaration.ESortDirection) From {{"OrderDate", GBasic.GDeclaration.ESortDirection.Descending}}
        ' The orders pad identifies an order by work table, status, company and code together.
        Dim id As String = GGBasic.FormatId(New GBString("Order"), New GBString("Pending"), company, New GBString("330000051"))
        ' Empty filter dictionaries, so all 51 orders of company 6 are paged, newest first: the
        ' 51st lands on page 2.
        Assert.Equal(2, _fixture.GGC.GetOrdersPadPage(company, New Dictionary(Of String, GBString), New Dictionary(Of String, GBString), New Dictionary(Of String, GBTimePeriod), sort, id))
        sort = New Dictionary(Of String, GBasic.GDeclaration.ESortDirection) From {{"Amount", GBasic.GDeclaration.ESortDirection.Descending}}
        ' Dearest first, order 330000001 with amount 1 is the 51st, again page 2.
        id = GGBasic.FormatId(New GBString("Order"), New GBString("Pending"), company, New GBString("330000001"))
        Assert.Equal(2, _fixture.GGC.GetOrdersPadPage(company, New Dictionary(Of String, GBString), New Dictionary(Of String, GBString), New Dictionary(Of String, GBTimePeriod), sort, id))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub ClientsPad_SortedByBirthDate_GivesThePageOfAClient(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim company As New GBString("7")
        Assert.True(_fixture.GGC.CopyInfoLabel(company), GBGlobal.GB.Error.ToString())
        ' 51 clients born a day apart: the youngest is the 51st, on page 2, when the oldest come first.
        For day As Integer = 1 To 51
            Dim client As New GClient
            client.CompanyCode.Value = "7" : client.Code.Value = (340000000 + day).ToString() : client.Name.Value = "Vidal"
            ' Day d is born on 1 January 1980 plus d days, so 340000051 is the youngest and comes
            ' last in ascending order.
            client.BirthDate.Value = New Date(1980, 1, 1).AddDays(day)
            Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        Dim sort As New Dictionary(Of String, GBasic.GDeclaration.ESortDirection) From {{"BirthDate", GBasic.GDeclaration.ESortDirection.Ascending}}
        ' Unlike orders, a client's id is just company and code.
        Dim id As String = GGBasic.FormatId(company, New GBString("340000051"))
        Assert.Equal(2, _fixture.GGC.GetClientsPadPage(company, New Dictionary(Of String, GBString), New Dictionary(Of String, GBString), New Dictionary(Of String, GBTimePeriod), sort, Nothing, False, id))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Archive_MovesAnEncashedPaymentPaidByTheArchiveDate(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim client As GClient = _fixture.AddClient("320000001", "Garnier")
        ' The payment goes straight into the encash work table, dated the day before the archive
        ' date used below.
        Dim payment As New GPaymentOrder With {.WorkTable = EPaymentOrderWorkTable.EPOWTEncash}
        payment.CompanyCode.Value = "1" : payment.Code.Value = "320000001" : payment.Client_Code.Value = client.Code.Value
        payment.Amount.Value = 30 : payment.PaymentDate.Value = Today.AddDays(-1)
        Assert.True(payment.AddNew(True), GBGlobal.GB.Error.ToString())
        ' As ShowArchiveOrder's OK does (frmArchiveOrder).
        Assert.True(client.TransferSaleAndPayment(New GBDate(Today), EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTArchive, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTArchive, True), GBGlobal.GB.Error.ToString())
        Dim archived As New GPaymentOrder
        Assert.True(archived.Find(EPaymentOrderWorkTable.EPOWTArchive, _company, payment.Code))
        ' The payment moved: it is found in the archive and no longer in encash.
        Assert.False(New GPaymentOrder().Find(EPaymentOrderWorkTable.EPOWTEncash, _company, payment.Code))
        ' The status bits: encashed, then archived, each once.
        Assert.Equal(EPaymentOrderWorkTable.EPOWTEncash Or EPaymentOrderWorkTable.EPOWTArchive, CType(archived.InternalStatus, EPaymentOrderWorkTable))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Archive_OfAnOrderWhoseCodeTheArchiveHolds_FailsAndKeepsTheOrder(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim client As GClient = _fixture.AddClient(If(sqlServer, "320000022", "320000021"), "Perrin")
        ' The archive already holds an order with the same code as the order left in edit.
        For Each table As EOrderWorkTable In {EOrderWorkTable.EOWTArchive, EOrderWorkTable.EOWTEdit}
            Dim order As New GOrder With {.WorkTable = table}
            order.CompanyCode.Value = "1" : order.Code.Value = client.Code.Value : order.Client_Code.Value = client.Code.Value : order.OrderDate.Value = Today.AddDays(-1)
            Assert.True(order.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        ' The clash makes the transfer return False, and the edit order is still there afterwards.
        Assert.False(client.TransferSaleAndPayment(New GBDate(Today), EOrderWorkTable.EOWTEdit, EOrderWorkTable.EOWTArchive, EPaymentOrderWorkTable.EPOWTEncash, EPaymentOrderWorkTable.EPOWTArchive, True))
        Assert.True(New GOrder().Find(EOrderWorkTable.EOWTEdit, _company, client.Code))
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub Limit_NameCriterion_BecomesTheWhereClause(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        _fixture.AddClient("270000001", "Marchand")
        Dim limit As New GLimit
        ' Boolean.GetHashCode gives 1 for True and 0 for False, so the two runs save limits "L1"
        ' and "L0".
        limit.CompanyCode.Value = "1" : limit.Code.Value = "L" & sqlServer.GetHashCode() : limit.Label.Value = "Names" : limit.CriteriaTypeCode = ERefCriteriaType.ERCTClient
        Assert.True(limit.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim criterion As New GLimitCriteria
        criterion.CompanyCode.Value = "1" : criterion.Limit_Code.Value = limit.Code.Value
        ' An equality criterion on the name whose value ends in "*".
        criterion.Criteria = ERefCriteriaAdvanced.ERCAClientName : criterion.Comparison = EComparison.ECEgal : criterion.Val.Value = "MARCH*"
        Assert.True(_fixture.GGC.AddNewLimitCriteria(criterion, True), GBGlobal.GB.Error.ToString())
        Dim loaded As New GLimit
        ' Reloading through Find and GetAllCriteria shows the criterion was stored, not merely
        ' kept in memory.
        Assert.True(loaded.Find(_company, limit.Code, ERefCriteriaType.ERCTClient) AndAlso loaded.GetAllCriteria(), GBGlobal.GB.Error.ToString())
        Dim where As String = loaded.MakeQueryLimit(ERefCriteriaAdvanced.ERCAClientName, "Client.Name")
        ' The "*" becomes the SQL wildcard "%", and the equality comparison becomes a LIKE.
        Assert.Equal("AND (Client.Name LIKE 'MARCH%')", where.Trim())
        Dim rs As GMDBResultSet = Nothing, count As Integer
        ' The clause starts with AND, so it is appended straight after an existing WHERE
        ' condition.
        Assert.True(_fixture.GGC.ExecuteQueryWithResult("SELECT Code FROM Client WHERE CompanyCode='1'" & where, rs, count))
        Assert.Equal("270000001", rs.rdoColumns("Code").Value)
    End Sub

    <Fact>
    Public Sub Limit_BooleanDifferentFromFalse_AsksForTrue()
        ' No database is touched: the criterion is put straight into CriteriaList.
        Dim limit As New GLimit
        Dim criterion As New GLimitCriteria
        criterion.Criteria = ERefCriteriaAdvanced.ERCANPAI : criterion.Comparison = EComparison.ECDiff : criterion.Val.Value = "False"
        limit.CriteriaList.Add(criterion)
        ' "Different from False" is written as "= True", with True rendered in SQL for the current
        ' engine.
        Assert.Equal("AND Client.NPAI=" & New GBBoolean(True).VBtoSQL(_fixture.GGC.BaseType), limit.MakeQueryLimitBoolean(ERefCriteriaAdvanced.ERCANPAI, "Client.NPAI").Trim())
    End Sub

    <Fact>
    Public Sub Config_OfANewCompany_HoldsTheDefaultRowItInserts()
        _fixture.UseEngine(True)
        Dim config As New GCConfig
        ' Values placed in the object before Find, so the test can see whether Find replaces them.
        config.MandatoryFields = New GMandatoryFields(129) : config.QuoteInvoiceTitle.Value = "Earlier company"
        Assert.True(config.Find(New GBString("8")), GBGlobal.GB.Error.ToString())
        Dim stored As New GCConfig
        Assert.True(stored.Find(New GBString("8")), GBGlobal.GB.Error.ToString())
        ' The object first loaded, after its preset values, must hold exactly what a second Find
        ' of company 8 reads back.
        Assert.Equal(String.Join(" ", stored.MandatoryFields.ToInteger(), stored.OrderInvoiceCopyQuantity, stored.SaleHisto.Value, stored.QuoteInvoiceTitle.Value),
                     String.Join(" ", config.MandatoryFields.ToInteger(), config.OrderInvoiceCopyQuantity, config.SaleHisto.Value, config.QuoteInvoiceTitle.Value))
    End Sub

    <Fact>
    Public Sub Renumbering_BeforeAnyCodeOfTheCashDesk_StartsAtOne()
        _fixture.UseEngine(True)
        Dim client As New GClient
        ' Company 7, code "5", which does not carry the cash desk prefix.
        client.CompanyCode.Value = "7" : client.Code.Value = "5" : client.Name.Value = "Renumbered"
        Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim company As String = _fixture.GGC.CompanyCode.Value, cashDesk As String = _fixture.GGC.CashDeskCode.Value
        ' RenumClient works on GGC's current company and cash desk, so both are switched and then
        ' restored in Finally, which still runs when the assertion throws; later tests depend on
        ' the shared GGC.
        _fixture.GGC.CompanyCode.Value = "7" : _fixture.GGC.CashDeskCode.Value = "97"
        Try
            Assert.True(_fixture.GGC.RenumClient(New Collection), GBGlobal.GB.Error.ToString())
        Finally
            _fixture.GGC.CompanyCode.Value = company : _fixture.GGC.CashDeskCode.Value = cashDesk
        End Try
        ' The cash desk prefix 97 followed by a seven-digit sequence starting at 1 gives
        ' 970000001.
        Assert.True(_fixture.GGC.FindClient(New GBString("7"), New GBString("970000001"), New GClient))
    End Sub

    <Fact>
    Public Sub LastClientCode_OfACashDesk_IsTheNumberAfterItsPrefix()
        ' Two codes with prefix 28 and one with 29: only 45 and 7 are candidates, and the larger,
        ' 45, is expected.
        _fixture.AddClient("280000045", "A") : _fixture.AddClient("280000007", "B") : _fixture.AddClient("290000099", "C")
        Dim last As Integer
        Assert.True(_fixture.GGC.FindLastClientCodeInDB(New GBString("28"), last))
        Assert.Equal(45, last)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub CommuteToLocal_ThenBack_KeepsACustomerCreatedOffline(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim code As New GBString(If(sqlServer, "300000002", "300000001"))
        ' Switches GGC onto the local database, so AddClient then writes there.
        Assert.True(_fixture.GGC.CommuteToLocal(_company, Nothing))
        Assert.True(_fixture.GGC.IsLocalDB())
        _fixture.AddClient(code.Value, "Offline")
        ' Coming back takes the offline customer along to the main database.
        Assert.True(_fixture.GGC.CommuteFromLocal(_company, Nothing), GBGlobal.GB.Error.ToString())
        Assert.False(_fixture.GGC.IsLocalDB())
        Dim found As New GClient
        Assert.True(_fixture.GGC.FindClient(_company, code, found))
        Assert.Equal("Offline", found.Name.Value)
    End Sub

    <Fact>
    Public Sub ByQuery_StoresTheDeleteInsteadOfRunningIt()
        Dim client As GClient = _fixture.AddClient("310000001", "Kept")
        ' GGQuery must be initialised before ByQuery has somewhere to store the query.
        Assert.True(New GGQuery.GGQGlobal().GGQ.Init(), GBGlobal.GB.Error.ToString())
        ' Reset in Finally so the shared GGC does not keep storing queries for later tests.
        _fixture.GGC.ByQuery = True
        Try
            Assert.True(client.Delete(True), GBGlobal.GB.Error.ToString())
        Finally
            _fixture.GGC.ByQuery = False
        End Try
        ' The customer still exists: the DELETE was stored and not executed.
        Assert.True(_fixture.GGC.FindClient(_company, client.Code, New GClient))
        Using store As New GMDB
            Dim rs As GMDBResultSet = Nothing, count As Integer
            ' Reads the GGQuery store through its own DSN, keeping only DELETE FROM Client queries
            ' recorded for this fixture's DSN.
            Assert.True(store.Init("GGQuery") AndAlso store.ExecuteQueryWithResult("SELECT Query FROM Query WHERE DSN='" & DallaBexFixture.Dsn & "' AND Query LIKE 'DELETE FROM Client %'", rs, count))
            Assert.Equal(1, count)
            Assert.Contains("'310000001'", CStr(rs.rdoColumns("Query").Value))
        End Using
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub DBInfo_Db_IsTheFileOrTheServerAndDatabase(ByVal sqlServer As Boolean)
        _fixture.UseEngine(sqlServer)
        Dim info As New GUIInfo.DBInfo(GData.GDeclaration.EDatabaseDescriptor.EDDDallaBex, _fixture.GGC)
        ' For SQL Server, Db is the server followed by the database in parentheses; for Access, it
        ' is the full path of the MDB under Root.
        Assert.Equal(If(sqlServer, "(local) (DallaBex)", Path.Combine(_fixture.Root, "DB", "DallaBex.MDB")), info.Db)
    End Sub
End Class
