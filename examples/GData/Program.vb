''' <summary>
''' GData on a workstation of its own (a folder in the temporary folder): GD.Init creates the data
''' layer's databases, then a company, a cashier, a currency, a ticket and a price group are added
''' through GData's classes (a second cashier and a second currency of the same codes are refused),
''' the cashier logs in, the ticket's price for a date and the first page of the ticket pad are
''' read, and a wrong password is refused.
''' With the argument "sqlserver" GData's DSN is a SQL Server DSN (the MariaDB database GData);
''' without it, the Access DSN that GD.Init makes (an SQLite file).
''' </summary>
Module Program
    Private ReadOnly Dsns() As String = {"GDataExample", "GSafe", "GDevice", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}

    Function Main(ByVal args() As String) As Integer
        Dim root As String = Path.Combine(Path.GetTempPath(), "gdata-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Dim workstation As New PutAside(root, {"G7Path", "GPath", "GLocalPath"}, Dsns)
        Try
            Return Run(root, args.Length > 0 AndAlso args(0).Equals("sqlserver", StringComparison.OrdinalIgnoreCase))
        Finally
            Dim gd As GGData = New GDGlobal().GD
            gd.DisconnectDB()
            workstation.Dispose()
        End Try
    End Function

    Private Function Run(ByVal root As String, ByVal sqlServer As Boolean) As Integer
        ' GData.ini as shipped, naming the example's own DSN; the action pad models (none here).
        Directory.CreateDirectory(Path.Combine(root, "ini"))
        Directory.CreateDirectory(Path.Combine(root, "Model", "ActionPad"))
        Dim ini As String = Path.Combine(root, "ini", "GData.ini")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DB", "GData.ini"), ini)
        Call New GBasic.GConfig(ini).WriteString("Database", "GData", "GDataExample")
        If sqlServer Then
            ' The database on the server is named like its schema, GData (made from GData.sql when missing).
            GDsn.MakeDsnSQLServer("GDataExample", "(local)", "GData").Save(False)
        End If

        Dim gd As GGData = New GDGlobal().GD
        GBGlobal.GB.SetNoMsgBoxForError()
        If Not gd.Init() Then Return Fail("GD.Init")
        Console.WriteLine("GD.Init: " & If(sqlServer, "SQL Server DSN, MariaDB database GData", "Access DSN, " & Path.Combine(root, "DB", "GData.MDB")))
        Dim kept As Integer = 0
        For Each component As GAbstractGDCComponent In gd.GetAllGDCComponents()
            If component IsNot Nothing Then kept += 1
        Next
        Console.WriteLine("Contract components kept by Init: " & kept & " of 5 (no company, so no right, yet)")

        ' GData's services (GSafe), then a company with what GData gives a new company (all services,
        ' profile AA, calendar STAND with its period type, price group STAND, currencies...).
        If Not gd.RepairServices() Then Return Fail("RepairServices")
        Dim company As New GCompany
        company.Code.Value = "1"
        company.Name.Value = "Ski area"
        If Not company.AddNew(True) OrElse Not company.Init(True) Then Return Fail("company")
        Console.WriteLine("Company " & company.Code.Value & " " & company.Name.Value & ", price group " & company.PriceGroup_Code.Value)

        ' A cashier with a password, valid this season, with the company's profile AA.
        Dim cashier As New GCashier
        cashier.CompanyCode.Value = "1"
        cashier.Code.Value = "ANNA"
        cashier.Name.Value = "Anna"
        cashier.Password.Value = "snow"
        cashier.Profile_CompanyCode.Value = "1"
        cashier.Profile_Code.Value = "AA"
        cashier.StartDate.Value = Today.AddMonths(-1)
        cashier.EndDate.Value = Today.AddMonths(6)
        cashier.Valid.Value = True
        If Not cashier.AddNew(True) Then Return Fail("cashier")

        ' A currency, made the main currency of the prices.
        Dim currency As New GCurrency
        currency.CompanyCode.Value = "1"
        currency.Code.Value = "752"
        currency.CodeAlpha.Value = "kr"
        currency.CodeIso.Value = "SEK"
        currency.Label.Value = "Swedish krona"
        currency.CFormat.Value = "###,##0.00"
        currency.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn
        currency.CurrencyPrecision.Value = 0.01
        currency.CashPrecision.Value = 0.01
        currency.BusinessRound.Value = 0.01
        If Not currency.AddNew(True) Then Return Fail("currency")
        If Not gd.FindCurrency(currency.CompanyCode, currency.Code, gd.MainCurrency) Then Return Fail("FindCurrency")

        ' A second cashier and a second currency of the same codes: the tables' keys refuse them.
        Dim twin As New GCashier
        twin.CompanyCode.Value = "1" : twin.Code.Value = "ANNA" : twin.Name.Value = "Another Anna" : twin.Password.Value = "rain"
        twin.Profile_CompanyCode.Value = "1" : twin.Profile_Code.Value = "AA" : twin.Valid.Value = True
        Dim added As Boolean = twin.AddNew(True)
        Console.WriteLine("Second cashier ANNA, AddNew: " & added & If(added, "", " (" & GBGlobal.GB.Error.ToString() & ")"))
        Dim twinCurrency As New GCurrency With {.CurrencyType = GData.GDeclaration.ECurrencyType.ECTIn}
        twinCurrency.CompanyCode.Value = "1" : twinCurrency.Code.Value = "752" : twinCurrency.CodeAlpha.Value = "kr" : twinCurrency.CodeIso.Value = "SEK"
        twinCurrency.Label.Value = "Other krona" : twinCurrency.CFormat.Value = "0.00"
        twinCurrency.CurrencyPrecision.Value = 0.01 : twinCurrency.CashPrecision.Value = 0.01 : twinCurrency.BusinessRound.Value = 0.01
        added = twinCurrency.AddNew(True)
        Console.WriteLine("Second currency 752, AddNew: " & added & If(added, "", " (" & GBGlobal.GB.Error.ToString() & ")"))
        Dim stays As New GCurrency
        If Not gd.FindCurrency(currency.CompanyCode, currency.Code, stays) Then Return Fail("FindCurrency 752")
        Console.WriteLine("Currency 752 found: " & stays.Label.Value)

        ' A day ticket: its product type, customer type and unit, then the ticket (code made from them).
        Dim product As New GProductType With {.SortOrder = 1}
        product.CompanyCode.Value = "1" : product.Code.Value = "S" : product.Label.Value = "Ski lifts"
        Dim customer As New GCustomerType With {.SortOrder = 1}
        customer.CompanyCode.Value = "1" : customer.Code.Value = "A" : customer.Label.Value = "Adult"
        Dim unit As New GUnit With {.RefUnit = GData.GDeclaration.ERefUnit.ERUDay}
        unit.CompanyCode.Value = "1" : unit.Code.Value = "J" : unit.Label.Value = "Day" : unit.NumberOfRefUnit.Value = 1
        If Not product.AddNew(True) OrElse Not customer.AddNew(True) OrElse Not unit.AddNew(True) Then Return Fail("ticket categories")
        Dim ticket As New GTicket With {.MinUnit = 1, .MaxUnit = 3, .TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket, .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice}
        ticket.CompanyCode.Value = "1"
        ticket.Label.Value = "Adult day pass"
        ticket.ProductType_CompanyCode.Value = "1" : ticket.ProductType_Code.Value = "S"
        ticket.CustomerType_CompanyCode.Value = "1" : ticket.CustomerType_Code.Value = "A"
        ticket.Unit_CompanyCode.Value = "1" : ticket.Unit_Code.Value = "J"
        If Not ticket.AddNew(True) Then Return Fail("ticket")
        Console.WriteLine("Ticket " & ticket.Code.Value & " " & ticket.Label.Value)

        ' A price group on calendar STAND: 300 kr a day, 380 kr in the holiday period.
        Dim holidays As New GPeriodType
        holidays.CompanyCode.Value = "1" : holidays.Calendar_Code.Value = "STAND" : holidays.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        holidays.Code.Value = "HOL" : holidays.Label.Value = "Holidays"
        If Not holidays.AddNew(True) Then Return Fail("period type")
        Dim period As New GPeriod With {.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
        period.CompanyCode.Value = "1" : period.Calendar_Code.Value = "STAND" : period.PeriodType_Code.Value = "HOL"
        period.StartDate.Value = Today.AddDays(10) : period.EndDate.Value = Today.AddDays(20)
        If Not period.AddNew(True) Then Return Fail("period")
        Dim calendar As New GCalendar
        If Not gd.FindCalendar(company.Code, New GBString("STAND"), GData.GDeclaration.ECalendarType.ECATPrice, calendar) Then Return Fail("calendar")
        Dim winter As New GPriceGroup With {.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
        winter.CompanyCode.Value = "1" : winter.Code.Value = "WINTER" : winter.Label.Value = "Winter"
        winter.Calendar_CompanyCode.Value = "1" : winter.Calendar_Code.Value = "STAND"
        winter.Sale.Value = True
        If Not winter.AddNew(True) Then Return Fail("price group")
        For Each entry As KeyValuePair(Of String, Double) In {New KeyValuePair(Of String, Double)(calendar.PeriodType_Code.Value, 300), New KeyValuePair(Of String, Double)("HOL", 380)}
            Dim price As New GPrice With {.Ticket_MinUnit = ticket.MinUnit, .PeriodType_CalType = GData.GDeclaration.ECalendarType.ECATPrice}
            price.CompanyCode.Value = "1" : price.PriceGroup_CompanyCode.Value = "1" : price.PriceGroup_Code.Value = "WINTER"
            price.Ticket_CompanyCode.Value = "1" : price.Ticket_Code.Value = ticket.Code.Value
            price.PeriodType_CompanyCode.Value = "1" : price.PeriodType_cal.Value = "STAND" : price.PeriodType_Code.Value = entry.Key
            price.TCurrency_CompanyCode.Value = "1" : price.TCurrency_Code.Value = currency.Code.Value
            price.Price.Value = entry.Value
            If Not price.AddNew(True) Then Return Fail("price " & entry.Key)
        Next

        ' The cashier's login. GD.Connect needs the profile of the workstation's cash desk type, found
        ' from its lock key; there is no lock key here, so it refuses. The rules behind it, with the
        ' code's own calls: the cashier is found, valid, and the password must match.
        Dim connected As Boolean = gd.Connect(company.Code, cashier.Code, New GBString("snow"), False, New GCashier, New GCashDesk)
        Console.WriteLine("GD.Connect ANNA/snow: " & connected & If(connected, "", " (no lock key, so no cash desk type profile: " & GBGlobal.GB.Error.ToString() & ")"))
        Dim session As New GCashier
        If Not gd.FindCashierAndAdministrator(company.Code, cashier.Code, New GBString("snow"), session) Then Return Fail("FindCashierAndAdministrator")
        Console.WriteLine("Cashier " & session.Code.Value & " (" & session.Name.Value & "), valid: " & session.ValidateDate() & ", password snow: " & session.ValidatePassword(New GBString("snow")) & ", profile " & session.Profile_Code.Value & ", may sell tickets: " & session.Allow("SSale"))

        ' The price of the ticket for a date, and the first page of the company's ticket pad.
        For Each day As Date In {Today, Today.AddDays(15)}
            Dim amount As New GBDouble
            Dim found As Boolean = winter.FindPriceWithDate(ticket, 1, currency.Code, New GBDate(day), amount, True)
            Console.WriteLine("Price on " & day.ToString("yyyy-MM-dd") & ": " & If(found, amount.Value.ToString("0.00") & " " & currency.CodeAlpha.Value, "none"))
        Next
        Dim page As DataTable = Nothing
        Dim count As Integer
        Dim filter As New Dictionary(Of String, GBString) From {{"Name", New GBString("Adult*")}}
        If Not gd.ExtractAllTicket(company.Code, False) OrElse Not gd.UpdateTicketPadTable(company.Code, New GBString("00"), filter, Nothing, Nothing, Nothing, New Dictionary(Of String, GBasic.GDeclaration.ESortDirection), 1, page, count, Nothing) Then Return Fail("ticket pad")
        Console.WriteLine("Ticket pad of cash desk 00, page 1 (" & count & " rows, one per ticket and usage):")
        For Each row As DataRow In page.Rows
            Console.WriteLine("  " & String.Join(" | ", row.ItemArray))
        Next

        ' A wrong password is refused.
        Dim refused As Boolean = Not session.ValidatePassword(New GBString("rain"))
        Console.WriteLine("Password rain refused: " & refused)
        Return If(refused, 0, 1)
    End Function

    Private Function Fail(ByVal what As String) As Integer
        Console.WriteLine(what & " failed: " & GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
