Imports Microsoft.Win32

''' <summary>
''' A workstation of its own for the pay-per-use invoicing batch (017), in the folder Root: the
''' suite's registry folders point at it (the registry and the DSNs are the run's own: HOME and
''' MONO_REGISTRY_PATH). GData.ini and GSDControl.ini as shipped (the SD370 kind); GUIInvoicing.ini
''' with the automatic shift's [Adjustment] CashDeskModel ADJ and User AUTO. Company 1 holds the
''' rights SGDRideContract and SFRideContract, its mail goes to the local SMTP server (SMTP_SERVER,
''' default localhost; SMTP_PORT, default 2525), its main currency is CHF (756, made by
''' GCompany.Init) and its term payment TERM, and cashier ANNA asked for the ride alerts. Its
''' ride contract PPU invoices per used day and values the rides of its sale price group RIDE with
''' price group RIDEVAL (40 a day, 55 on the holiday of yesterday). Contract customer HOTEL has that
''' contract and bought two ride cards (a closed shift of ANNA loaded into accounting); SCHOOL has no
''' ride contract. The access control holds five rides of the two cards on two days.
''' </summary>
Public Class RideWorkstation
    Private Const General As String = ".Default\Software\IXNOREL\GENERAL"
    ''' <summary>The two ride cards sold to HOTEL: permission id and card serial number.</summary>
    Public Shared ReadOnly Cards()() As String = {New String() {"12_0101_1", "3-0012340001"}, New String() {"12_0101_2", "3-0012340002"}}

    Public Shared Sub Setup(ByVal Root As String)
        Using key As RegistryKey = Registry.Users.CreateSubKey(General)
            For Each name As String In {"G7Path", "GPath", "GLocalPath", "GCurrentPath"}
                key.SetValue(name, Root)
            Next
        End Using
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        For Each folder As String In {"ini", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(Root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"), True)
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(Root, "ini", "GSDControl.ini"), True)
        Call New GConfig(Path.Combine(Root, "ini", "GSDControl.ini")).WriteString("AccessControl", "Type", "1")
        Dim ini As New GConfig(Path.Combine(Root, "ini", "GUIInvoicing.ini"))
        ini.WriteString("Adjustment", "CashDeskModel", "ADJ")
        ini.WriteString("Adjustment", "User", "AUTO")

        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Check(gd.Init() AndAlso gd.RepairServices(), "GD.Init")
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        company.Mail.Value = "rides@ski.example"
        company.MailServerName.Value = If(Environment.GetEnvironmentVariable("SMTP_SERVER"), "localhost")
        company.MailServerPort = CInt(If(Environment.GetEnvironmentVariable("SMTP_PORT"), "2525"))
        Check(company.AddNew(True) AndAlso company.Init(True), "company")
        For Each right As String In {"SGDRideContract", "SFRideContract"}
            Dim service As New GSafe.GService
            service.Code.Value = right
            Check(company.LinkAutorisation(service, True), right)
        Next

        Dim term As New GData.GPaymentType
        term.CompanyCode.Value = "1" : term.Code.Value = "TERM" : term.Label.Value = "On account"
        Check(term.AddNew(True), "payment type")
        Dim tax As New GData.GTax
        tax.CompanyCode.Value = "1" : tax.Code.Value = "VAT" : tax.Label.Value = "VAT"
        Check(tax.AddNew(True) AndAlso tax.AddNewPeriod(New GBDate(Today.AddYears(-1)), New GBDouble(8.1), True), "tax")
        gd.GDConfig.MainCurrency_CompanyCode.Value = "1" : gd.GDConfig.MainCurrency_Code.Value = "756"
        gd.GDConfig.TermPayment_CompanyCode.Value = "1" : gd.GDConfig.TermPayment_Code.Value = "TERM"
        gd.GDConfig.StartDate.Value = Today.AddDays(-30)
        Check(gd.GDConfig.Update(True), "configuration")

        ' The ride ticket, and price group RIDEVAL on calendar STAND: 40 a day, 55 on the holiday of yesterday.
        Dim product As New GData.GProductType With {.SortOrder = 1}
        product.CompanyCode.Value = "1" : product.Code.Value = "R" : product.Label.Value = "Rides"
        Dim customer As New GData.GCustomerType With {.SortOrder = 1}
        customer.CompanyCode.Value = "1" : customer.Code.Value = "A" : customer.Label.Value = "Adult"
        Dim unit As New GData.GUnit With {.RefUnit = GData.GDeclaration.ERefUnit.ERUDay}
        unit.CompanyCode.Value = "1" : unit.Code.Value = "J" : unit.Label.Value = "Day" : unit.NumberOfRefUnit.Value = 1
        Check(product.AddNew(True) AndAlso customer.AddNew(True) AndAlso unit.AddNew(True), "ticket categories")
        Dim ticket As New GData.GTicket With {.MinUnit = 1, .MaxUnit = 1, .TType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket, .PriceMode = GData.GDeclaration.ETicketPriceMode.ETPMAutomaticPrice}
        ticket.CompanyCode.Value = "1" : ticket.Label.Value = "Ride day"
        ticket.ProductType_CompanyCode.Value = "1" : ticket.ProductType_Code.Value = "R"
        ticket.CustomerType_CompanyCode.Value = "1" : ticket.CustomerType_Code.Value = "A"
        ticket.Unit_CompanyCode.Value = "1" : ticket.Unit_Code.Value = "J"
        ticket.Tax_CompanyCode.Value = "1" : ticket.TaxCode.Value = "VAT"
        Check(ticket.AddNew(True), "ticket")
        Dim holiday As New GData.GPeriodType
        holiday.CompanyCode.Value = "1" : holiday.Calendar_Code.Value = "STAND" : holiday.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice
        holiday.Code.Value = "HOL" : holiday.Label.Value = "Holiday"
        Dim period As New GData.GPeriod With {.Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
        period.CompanyCode.Value = "1" : period.Calendar_Code.Value = "STAND" : period.PeriodType_Code.Value = "HOL"
        period.StartDate.Value = Today.AddDays(-1) : period.EndDate.Value = Today.AddDays(-1)
        Check(holiday.AddNew(True) AndAlso period.AddNew(True), "holiday")
        Dim calendar As New GData.GCalendar
        Check(gd.FindCalendar(company.Code, New GBString("STAND"), GData.GDeclaration.ECalendarType.ECATPrice, calendar), "calendar")
        Dim valued As New GData.GPriceGroup With {.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
        valued.CompanyCode.Value = "1" : valued.Code.Value = "RIDEVAL" : valued.Label.Value = "Rides valued"
        valued.Calendar_CompanyCode.Value = "1" : valued.Calendar_Code.Value = "STAND"
        valued.Sale.Value = True
        Check(valued.AddNew(True), "price group")
        For Each entry As KeyValuePair(Of String, Double) In {New KeyValuePair(Of String, Double)(calendar.PeriodType_Code.Value, 40), New KeyValuePair(Of String, Double)("HOL", 55)}
            Dim price As New GData.GPrice With {.Ticket_MinUnit = ticket.MinUnit, .PeriodType_CalType = GData.GDeclaration.ECalendarType.ECATPrice}
            price.CompanyCode.Value = "1" : price.PriceGroup_CompanyCode.Value = "1" : price.PriceGroup_Code.Value = "RIDEVAL"
            price.Ticket_CompanyCode.Value = "1" : price.Ticket_Code.Value = ticket.Code.Value
            price.PeriodType_CompanyCode.Value = "1" : price.PeriodType_cal.Value = "STAND" : price.PeriodType_Code.Value = entry.Key
            price.TCurrency_CompanyCode.Value = "1" : price.TCurrency_Code.Value = "756"
            price.Price.Value = entry.Value
            Check(price.AddNew(True), "price " & entry.Key)
        Next

        ' The contract customers, and ANNA who asked for the ride alerts.
        For Each code As String In {"HOTEL", "SCHOOL"}
            Dim b2b As New GData.GContractCustomer
            b2b.CompanyCode.Value = "1" : b2b.Code.Value = code : b2b.Name.Value = If(code = "HOTEL", "Hotel Alpina", "Ski school")
            b2b.Valid.Value = True
            If code = "HOTEL" Then b2b.RideContract_CompanyCode.Value = "1" : b2b.RideContract_Code.Value = "PPU"
            Check(b2b.AddNew(True), "customer " & code)
        Next
        Dim cashier As New GData.GCashier With {.MailAdvertRide = GData.GCashier.EMailAdvertType.All}
        cashier.CompanyCode.Value = "1" : cashier.Code.Value = "ANNA" : cashier.Name.Value = "Anna"
        cashier.Mail.Value = "anna@ski.example" : cashier.Profile_CompanyCode.Value = "1" : cashier.Profile_Code.Value = "AA"
        cashier.StartDate.Value = Today.AddMonths(-1) : cashier.EndDate.Value = Today.AddMonths(6) : cashier.Valid.Value = True
        Check(cashier.AddNew(True), "cashier")

        ' The ride contract PPU (per used day) in the ride component's database.
        GDsn.MakeDsnAccess("GDCRide", Path.Combine(Root, "DB", "GDCRide.MDB")).Save(False)
        Using db As New GMDB
            Check(db.Init("GDCRide"), "GDCRide")
            Check(db.ExecuteQueryWithParameters("INSERT INTO Contract (CompanyCode, Code, Label, InsertDate, UpdateDate, InvoiceMode) VALUES ('1', 'PPU', 'Pay per use', @p0, @p0, 1)", Now) AndAlso
                  db.ExecuteQuery("INSERT INTO ContractPriceGroup (CompanyCode, Contract_Code, PriceGroup_CompanyCode, PriceGroup_Code) VALUES ('1', 'PPU', '1', 'RIDE')") AndAlso
                  db.ExecuteQuery("INSERT INTO ContractPriceGroupLink (CompanyCode, Contract_Code, IPriceGroup_CompanyCode, IPriceGroup_Code, RPriceGroup_CompanyCode, RPriceGroup_Code) VALUES ('1', 'PPU', '1', 'RIDE', '1', 'RIDEVAL')"), "contract")
        End Using

        ' HOTEL's two ride cards, sold by ANNA in price group RIDE: a closed shift loaded into accounting.
        Dim gsl As GSale.GGSale = New GSale.GSLGlobal().GSL
        Check(gsl.CreateCurrentSCashState(company.Code, New GBString("ANNA"), New GBString("CAISSE"), New GBString("01")), "ANNA's shift")
        For i As Integer = 0 To Cards.Length - 1
            Dim sale As New GSale.GSOperation With {.InternalRef = i + 1, .TransactionCode = 1, .OperationType = GSale.GDeclaration.EOperation.Sale, .Quantity = 1, .Usage = 1}
            sale.TicketCode.Value = ticket.Code.Value : sale.PriceGroupCode.Value = "RIDE" : sale.ContractCustomerCode.Value = "HOTEL" : sale.Label.Value = "Ride card"
            Dim card As New GSale.GSSaleMoreInfo : card.Code.Value = "CTNUM" : card.Info.Value = Cards(i)(1)
            Dim permission As New GSale.GSSaleMoreInfo : permission.Code.Value = "UPID" : permission.Info.Value = Cards(i)(0)
            Check(gsl.AddNewUpdateSOperation(sale) AndAlso sale.AddNewSSaleMoreInfo(card) AndAlso sale.AddNewSSaleMoreInfo(permission), "card sale")
        Next
        Check(gsl.StopCashDesk(New GBDate(Today.AddDays(-5))), "StopCashDesk")
        Dim shifts As New GSale.GCollectionGSCashState
        shifts.Add(gsl.SCashState)
        Check(GAccount.GAGlobal.GA.Init(company.Code) AndAlso GAccount.GAGlobal.GA.LoadSCashStates(shifts, False, 0, 0, 0, 0), "accounting")

        ' Five rides: the first card twice two days ago and once yesterday, the second once each day.
        Check(New GSDControl.GSDGlobal().GGSDC.Init(), "GGSDC.Init")
        Using db As New GMDB
            Check(db.Init("SD370"), "SD370")
            For Each ride As Object() In {New Object() {0, -2 + 9.25 / 24}, New Object() {0, -2 + 14 / 24}, New Object() {0, -1 + 10 / 24}, New Object() {1, -2 + 11 / 24}, New Object() {1, -1 + 15.5 / 24}}
                Dim card() As String = Cards(CInt(ride(0)))
                Check(db.ExecuteQueryWithParameters("INSERT INTO ACSkiRide (PermissionId, SDSerialNumber, RideDate) VALUES (@p0, @p1, @p2)", card(0), card(1), Today.AddDays(CDbl(ride(1)))), "ride")
            Next
        End Using
        gd.DisconnectDB()
        GAccount.GAGlobal.GA.DisconnectDB()
        Call New GSDControl.GSDGlobal().GGSDC.DisconnectDB()
    End Sub

    Private Shared Sub Check(ByVal ok As Boolean, ByVal what As String)
        If Not ok Then Throw New InvalidOperationException(what & " failed: " & GBGlobal.GB.Error.ToString())
    End Sub
End Class
