
''' <summary>
''' The host's part of SydeLor, the customer screens (the cash desk program is not in the
''' repository): a workstation of its own (a folder in the temporary folder) with company 1, the
''' cashier ANNA, two customers with a card each, two sales, two orders with a line each, two
''' payment orders, a family, a saved search, a card printer whose reader is the stand-in of
''' stubs/GDeviceHosts, and the access control on (its SD370 database); then GWGC.Init and the entry
''' point named by the argument (ShowClient, the customer list, by default). With --script the
''' windows are worked as a person would (for ShowClient: a customer searched by name, the sheet
''' opened, its sale history listed for an accounting date, the mailing box changed and saved, a
''' card created, blocked and unblocked, the photo window opened; the other entry points: see
''' Steps); then what the databases hold is printed. Without it the windows stay for a person.
''' </summary>
Module Program
    ''' <summary>
    ''' The DSN names that PutAside removes when it starts. Its Dispose deletes whatever this run
    ''' left under these names and saves back the ones that existed before.
    ''' </summary>
    Private ReadOnly Dsns() As String = {"DallaBex", "DallaBexLocal", "GData", "GSafe", "GDevice", "GGQuery", "GCard", "SD370", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' Written into the card printer's card.txt during the ShowClient script. It is the number the
    ''' card created from the sheet ends up with.
    ''' </summary>
    Private Const NewCard As String = "3-4002000777"
    ''' <summary>
    ''' The accepted entry points. Any other entry prints this list, and Main returns 2 before
    ''' anything is set up.
    ''' </summary>
    Private ReadOnly Entries() As String = {"ShowClient", "ShowOrderList", "ShowPayOrderList", "ShowArchiveOrder", "ShowFamily", "ShowCommuteDB", "ShowLimitList", "ShowWebLogin", "ShowCreateMultiCards"}

    Function Main(ByVal args() As String) As Integer
        ' The first argument not starting with "--" is the entry, so "--script ShowFamily" and
        ' "ShowFamily --script" both work. With no such argument the entry is ShowClient.
        Dim entry As String = If(args.FirstOrDefault(Function(a) Not a.StartsWith("--")), "ShowClient")
        If Not Entries.Contains(entry) Then Console.WriteLine("Entry points: " & String.Join(", ", Entries)) : Return 2
        ' The screens read back the dates they show as dd/mm/yyyy, in the suite's own locale.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' A fixed folder that is deleted at the start, so each run begins from an empty
        ' workstation. This is also why the File.Copy calls in Run can go without overwrite.
        Dim root As String = Path.Combine(Path.GetTempPath(), "sydelor-example")
        If Directory.Exists(root) Then Directory.Delete(root, True)
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(root, "Spool"))
        ' Only these three path values are pointed at the root. PutAside keeps their earlier
        ' values and the DSNs for Dispose.
        Dim workstation As New PutAside(root, {"G7Path", "GPath", "GLocalPath"}, Dsns)
        ' Finally runs whether Run returns 0, returns 1 through Fail, or throws. The suite's
        ' connections and the resource manager are released first, then PutAside restores the
        ' registry and the DSNs.
        Try
            Return Run(root, args.Contains("--script"), entry)
        Finally
            Call New SydeLor.GWGCGlobal().GWGC.DisconnectAll()
            Call New GData.GDGlobal().GD.DisconnectDB()
            Call New GDevice.GDevGlobal().GDev.DisconnectDB()
            Torvozo.Internationalization.ResourceFileManager.MyInstance.Dispose()
            workstation.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Returns 0, or 1 through Fail at the first setup step that fails. Order: files and devices,
    ''' GData data, GWGC.Init, the session and the sample data, the queued script, the entry point,
    ''' and then the printout of the databases.
    ''' </summary>
    Private Function Run(ByVal root As String, ByVal script As Boolean, ByVal entry As String) As Integer
        ' The settings as shipped: GData.ini, DallaBex.ini, SydeLor.ini, GDevice.ini with the card
        ' printer, GSDControl.ini with the access control on; the model database.
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' File.Copy here has no overwrite. A target that already existed would raise IOException,
        ' which cannot happen after Main deleted the root.
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(root, "ini", "GSDControl.ini"))
        ' AccessControl Type 1 is written into the copied GSDControl.ini before any Init is
        ' called.
        Call New GConfig(Path.Combine(root, "ini", "GSDControl.ini")).WriteInteger("AccessControl", "Type", 1)
        For Each name As String In {"DallaBex.ini", "SydeLor.ini", "GDevice.ini"}
            File.Copy(Path.Combine(bin, name), Path.Combine(root, "LocalIni", name))
        Next
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(root, "ModelDB", "DallaBex.mdb"))
        ' The forms' pictures, blank placeholders here.
        Directory.CreateDirectory(Path.Combine(root, "Picture"))
        ' Copies every file in the program's Picture folder, whatever it holds.
        For Each picture As String In Directory.GetFiles(Path.Combine(bin, "Picture"))
            File.Copy(picture, Path.Combine(root, "Picture", Path.GetFileName(picture)))
        Next
        Dim device As New GConfig(Path.Combine(root, "LocalIni", "GDevice.ini"))
        device.WriteInteger("Device", "NumberOfPrinter", 1)
        ' One printer, of the Other type. Its name CardPrinter is also the spool subfolder that
        ' ShowClientSteps writes the card into.
        device.WriteInteger("Printer1", "Type", CShort(GDevice.GDeclaration.EPrinterType.Other))
        device.WriteString("Printer1", "Name", "CardPrinter")
        device.WriteInteger("Device", "NumberOfCompany", 1)
        device.WriteString("Company1", "Company", "1")
        ' The value is "1," followed by the integer of ePrintedCardProductionList.
        device.WriteString("Company1", "CARD", "1," & CInt(GDevice.GDeclaration.EPaperSource.ePrintedCardProductionList))
        GDsn.MakeDsnAccess("GDevice", Path.Combine(root, "DB", "GDevice.MDB")).Save(False)
        Using db As New GMDB
            If Not db.Init("GDevice") Then Return Fail("GDevice.MDB")
            ' Registers, under the Other type's code, the class name GDeviceHosts.StandInPrinter
            ' as the driver of that printer type.
            db.ExecuteQueryWithParameters("INSERT INTO PrinterType (Code, Label, Driver) VALUES (@p0, @p1, @p2)", CInt(GDevice.GDeclaration.EPrinterType.Other), "Stand-in card printer", "GDeviceHosts.StandInPrinter")
        End Using

        ' The host's data: company 1 with its services, the cashier ANNA (profile AA, which company 1
        ' allows every service) and the card support.
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        ' RepairServices runs only when Init succeeded, because of OrElse.
        If Not gd.Init() OrElse Not gd.RepairServices() Then Return Fail("GD.Init")
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        ' The company is added and then initialised. Either step failing stops the run.
        If Not company.AddNew(True) OrElse Not company.Init(True) Then Return Fail("company")
        Dim cashier As New GData.GCashier
        cashier.CompanyCode.Value = "1" : cashier.Code.Value = "ANNA" : cashier.Name.Value = "Anna"
        cashier.Profile_CompanyCode.Value = "1" : cashier.Profile_Code.Value = "AA" : cashier.Valid.Value = True
        If Not cashier.AddNew(True) Then Return Fail("cashier")
        ' Reloads ANNA through FindCashier and checks that profile AA grants
        ' SCRMOMCreateUpdatePayment. Otherwise the run stops here, before any screen opens.
        If Not gd.FindCashier(company.Code, cashier.Code, cashier) OrElse Not cashier.Allow("SCRMOMCreateUpdatePayment") Then Return Fail("cashier's profile")
        Dim support As New GData.GSupport
        support.CompanyCode.Value = "1" : support.Code.Value = "CARD" : support.Label.Value = "Card"
        If Not support.AddNew(True) Then Return Fail("support")
        If Not (New GDevice.GDevGlobal()).GDev.Init() Then Return Fail("GDevice.Init")

        ' SydeLor's Init, then the session of the cash desk: company, cash desk, cashier.
        Dim gwgc As SydeLor.GSydeLor = New SydeLor.GWGCGlobal().GWGC
        ' GWGC.Init comes after the company, cashier and card support exist and after GDev.Init.
        If Not gwgc.Init() Then Return Fail("GWGC.Init")
        Dim ggc As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
        ggc.CompanyCode.Value = "1" : ggc.CashDeskCode.Value = "01" : ggc.UserCode.Value = "ANNA"
        ' The card system code is stored as the text of the enum's integer, for example "3" if
        ' ECSSell were 3.
        ggc.CConfig.CardSystemCode.Value = CStr(CInt(GGCardSystem.GDeclaration.ECardSystem.ECSSell))
        ' Each array holds the customer code, name, surname and card number. The client and its
        ' card are added together, and either failing stops the run.
        For Each customer As String() In {New String() {"010000001", "Martin", "Anna", "3-4002000111"}, New String() {"010000002", "Durand", "Paul", "3-4002000222"}}
            Dim client As New DallaBex.GClient
            client.CompanyCode.Value = "1" : client.Code.Value = customer(0) : client.Name.Value = customer(1) : client.SurName.Value = customer(2)
            client.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard
            Dim card As New DallaBex.GBadgeHisto
            card.CompanyCode.Value = "1" : card.Client_Code.Value = customer(0) : card.NumBadge.Value = customer(3)
            card.Valid.Value = True : card.DeliveryDate.Value = Today : card.EndValidityDate.Value = Today.AddYears(1)
            card.CardSystemCode = GGCardSystem.GDeclaration.ECardSystem.ECSSell
            If Not client.AddNew(True) OrElse Not card.AddNew(True) Then Return Fail("customer " & customer(0))
        Next
        ' Set to 2, the number in the last customer code added (010000002).
        ggc.LastClientCode = 2
        ' Durand Paul's sales: a day pass ten days ago and a week pass forty days ago.
        For Each s As Object() In {New Object() {"DAY", "Day pass", 40, -10}, New Object() {"WEEK", "Week pass", 200, -40}}
            Dim sale As New DallaBex.GClientSaleOperation
            sale.CompanyCode.Value = "1" : sale.CashState_InternalRef.Value = "7" : sale.InternalRef = GBGlobal.GB.InternalRef()
            sale.ClientCompanyCode.Value = "1" : sale.ClientCode.Value = "010000002" : sale.AccountingDate.Value = Today.AddDays(s(3)) : sale.OperationDate.Value = Today.AddDays(s(3))
            ' With quantity 1 and no tax, Amount equals the price: 40 for DAY, 200 for WEEK.
            sale.TicketCode.Value = s(0) : sale.TicketLabel.Value = s(1) : sale.TicketQuantity = 1 : sale.TicketPrice.Value = s(2) : sale.Amount.Value = s(2) : sale.TaxAmount.Value = 0
            If Not sale.AddNew(True) Then Return Fail("sale " & s(0))
        Next
        ' An order with a line from today and a payment order of each customer (Martin's order sent
        ' to her home); the family Martin, Anna its head.
        For Each o As String() In {New String() {"010000000001", "010000001", "Day pass", "40"}, New String() {"010000000002", "010000002", "Week pass", "200"}}
            Dim order As New DallaBex.GOrder
            ' SendToHome is True only for 010000001, giving one order on each side of the
            ' sent-to-home criterion used by the ShowOrderList script.
            order.CompanyCode.Value = "1" : order.Code.Value = o(0) : order.Client_Code.Value = o(1) : order.OrderDate.Value = Today : order.SendToHome.Value = o(1) = "010000001"
            Dim line As New DallaBex.GSOOrder
            line.CompanyCode.Value = "1" : line.InternalRef = GBGlobal.GB.InternalRef() : line.OrderCompanyCode.Value = "1" : line.Order_Code.Value = o(0)
            line.ClientCompanyCode.Value = "1" : line.Client_Code.Value = o(1) : line.TicketLabel.Value = o(2) : line.Quantity = 1 : line.StartValidityDate.Value = Today
            Dim payment As New DallaBex.GPaymentOrder
            ' The payment order reuses the order's code. CDbl reads "40" and "200" under the fr-FR
            ' culture set in Main, where a whole number parses the same.
            payment.CompanyCode.Value = "1" : payment.Code.Value = o(0) : payment.Client_Code.Value = o(1) : payment.Amount.Value = CDbl(o(3)) : payment.PaymentDate.Value = Today : payment.CurrencyCode.Value = "EUR" : payment.Currency_CompanyCode.Value = "1"
            If Not order.AddNew(True) OrElse Not line.AddNew(True) OrElse Not payment.AddNew(True) Then Return Fail("order " & o(0))
        Next
        Dim family As New DallaBex.GFamily
        family.CompanyCode.Value = "1" : family.Code.Value = "F01" : family.Label.Value = "Martin"
        Dim member As New DallaBex.GMember
        member.CompanyCode.Value = "1" : member.Family_Code.Value = "F01" : member.Client_Code.Value = "010000001" : member.FamilyChef.Value = True
        ' A saved search of the customer list: the limit DUR, customers named Durand.
        Dim limit As New DallaBex.GLimit
        ' DUR is added with no criterion. The ShowLimitList script adds its one criterion.
        limit.CompanyCode.Value = "1" : limit.Code.Value = "DUR" : limit.Label.Value = "Durand" : limit.CriteriaTypeCode = DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
        If Not family.AddNew(True) OrElse Not member.AddNew(True) OrElse Not limit.AddNew(True) Then Return Fail("family")

        ' Steps only queues window actions and starts a timer. Timer ticks come through the
        ' message loop, so the actions run while the entry point below has its windows open.
        If script Then Steps(root, entry)
        ' Filled only by ShowCreateMultiCards. For every other entry it stays Nothing, and the
        ' line after the Select is skipped.
        Dim outList As Collection = Nothing
        Select Case entry
            Case "ShowClient"
                ' Console.WriteLine is passed as the callback, so whatever the screen sends
                ' through it is printed. An empty GBString is passed as well.
                gwgc.ShowClient(AddressOf Console.WriteLine, ggc.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch)
            Case "ShowOrderList"
                gwgc.ShowOrderList(AddressOf Console.WriteLine, DallaBex.GDeclaration.ECallMode.ECMSale, ggc.CompanyCode, New GBString, cashier, True, "", True)
            Case "ShowPayOrderList"
                gwgc.ShowPayOrderList(AddressOf Console.WriteLine, DallaBex.GDeclaration.ECallMode.ECMModification, ggc.CompanyCode, New GBString, cashier, True)
            Case "ShowArchiveOrder"
                Dim clients As New DallaBex.GCollectionGClient
                For Each code As String In {"010000001", "010000002"}
                    Dim client As New DallaBex.GClient
                    ' Only customers that FindClient finds are added, so the collection holds at
                    ' most these two.
                    If ggc.FindClient(ggc.CompanyCode, New GBString(code), client) Then clients.Add(client)
                Next
                gwgc.ShowArchiveOrder(clients)
            Case "ShowFamily"
                gwgc.ShowFamily(AddressOf Console.WriteLine, DallaBex.GDeclaration.ECallMode.ECMSearch, ggc.CompanyCode, cashier, True)
            Case "ShowCommuteDB"
                gwgc.ShowCommuteDB(ggc.CompanyCode)
            Case "ShowLimitList"
                gwgc.ShowLimitList(ggc.CompanyCode, True, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)
                ' With the script, the customer list opens after the limit list, and the last
                ' queued frmClientList step runs on it with DUR.
                If script Then gwgc.ShowClient(AddressOf Console.WriteLine, ggc.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch)
            Case "ShowWebLogin"
                gwgc.ShowWebLogin(New DallaBex.GWebLogin)
            Case "ShowCreateMultiCards"
                ' The company's miles contract M1: its price group WINTER, whose ticket group W holds
                ' the day pass DAY of the cash desk model 01.
                Dim winter As New GData.GPriceGroup With {.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
                winter.CompanyCode.Value = "1" : winter.Code.Value = "WINTER" : winter.Label.Value = "Winter" : winter.Sale.Value = True
                winter.Calendar_CompanyCode.Value = "1" : winter.Calendar_Code.Value = "STAND"
                winter.Group_CompanyCode.Value = "1" : winter.Group_Type.Value = "TARIF" : winter.Group_Code.Value = "W"
                ' The price group WINTER in calendar STAND belongs to the TARIF group W, which the
                ' GroupTicket row below fills with DAY.
                If Not winter.AddNew(True) Then Return Fail("price group")
                Using db As New GMDB
                    ' @p0 is bound to every column that uses it. The same GMDB is re-initialised
                    ' on the GCard DSN for the contract M1 of the miles type with price group
                    ' WINTER.
                    If Not db.Init(gd.DSN) OrElse Not db.ExecuteQueryWithParameters("INSERT INTO GroupTicket (CompanyCode, Group_CompanyCode, Group_Type, Group_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES (@p0, @p0, @p1, @p2, @p0, @p3, 1)", "1", "TARIF", "W", "DAY") OrElse
                       Not db.ExecuteQueryWithParameters("INSERT INTO TmpCDMTicket (CashDeskModel_CompanyCode, CashDeskModel_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Ticket_MaxUnit, Ticket_Label, Ticket_Usage) VALUES (@p0, @p1, @p0, @p2, 1, 1, @p3, 1)", "1", "01", "DAY", "Day pass") Then Return Fail("tickets")
                    If Not db.Init("GCard") OrElse Not db.ExecuteQueryWithParameters("INSERT INTO ManagementModel (CompanyCode, Code, Label, CardType, PriceGroupCode) VALUES (@p0, @p1, @p2, @p3, @p4)", "1", "M1", "Miles contract", CInt(GData.GDeclaration.ECardType.CT_MILE), "WINTER") Then Return Fail("contract")
                End Using
                Dim model As New GData.GCashDeskModel
                model.CompanyCode.Value = "1" : model.Code.Value = "01"
                Dim inList As New Collection
                ' The keyed entries CompanyCode, WarningQuantity (10) and CashDeskModel (model 01)
                ' are passed in.
                inList.Add(ggc.CompanyCode, "CompanyCode") : inList.Add(10, "WarningQuantity") : inList.Add(model, "CashDeskModel")
                gwgc.ShowCreateMultiCards(inList, outList)
        End Select

        ' Reads the keys TicketQuantity, TicketCode, ClientName, BadgeHisto and Action from
        ' outList. With the script, TicketQuantity comes from the 3 typed into GTicketQuantity.
        If outList IsNot Nothing Then Console.WriteLine("The host is asked for " & outList("TicketQuantity").Value & " card(s) of ticket " & outList("TicketCode").Value & " for " & outList("ClientName").Value & ", card system " & outList("BadgeHisto").CardSystemCode & ", card type " & outList("BadgeHisto").CardType & ", contract " & outList("BadgeHisto").ContractCode.Value & " (" & outList("Action").Value & ")")
        ' Print shows only column 0 of each row, so each query joins its fields into one text with
        ' || and turns a missing comment into an empty string.
        Print("Orders (code, customer, comment):", ggc.DSN, "SELECT Code || ' ' || Client_Code || ' ' || IFNULL(Comment, '') FROM CurrentOrder ORDER BY Code")
        Print("Payment orders (code, customer, amount):", ggc.DSN, "SELECT Code || ' ' || Client_Code || ' ' || Amount FROM CurrentPaymentOrder ORDER BY Code")
        ' The subquery lists each family's member codes with GROUP_CONCAT. A family without
        ' members shows an empty string rather than NULL.
        Print("Families (code, label, mailing, members):", ggc.DSN, "SELECT F.Code || ' ' || F.Label || ' ' || F.Mailing || ' ' || IFNULL((SELECT GROUP_CONCAT(Client_Code) FROM Member M WHERE M.Family_Code = F.Code), '') FROM Family F ORDER BY F.Code")
        Print("Web logins:", ggc.DSN, "SELECT [User] || ' ' || CashDeskCode FROM WebLogin")
        Console.WriteLine("The customer database holds:")
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            db.Init(ggc.DSN)
            ' The result set comes back through rs.
            db.ExecuteQueryWithParameters("SELECT Code, Name, SurName, Mailing FROM Client ORDER BY Code", rs, 0)
            Do While Not rs.EOF
                Console.WriteLine("  customer " & rs.rdoColumns("Code").Value & " " & rs.rdoColumns("Name").Value & " " & rs.rdoColumns("SurName").Value & ", mailing " & CBool(rs.rdoColumns("Mailing").Value))
                rs.MoveNext()
            Loop
            db.ExecuteQueryWithParameters("SELECT Client_Code, NumBadge, Valid, CauseDate FROM BadgeHisto ORDER BY Client_Code, NumBadge", rs, 0)
            Do While Not rs.EOF
                ' A NULL CauseDate means the card was never blocked. Otherwise the date is printed
                ' as yyyy-MM-dd HH:mm whatever the thread's culture.
                Console.WriteLine("  card " & rs.rdoColumns("NumBadge").Value & " of " & rs.rdoColumns("Client_Code").Value & ", valid " & CBool(rs.rdoColumns("Valid").Value) & If(IsDBNull(rs.rdoColumns("CauseDate").Value), "", ", blocked on " & CDate(rs.rdoColumns("CauseDate").Value).ToString("yyyy-MM-dd HH:mm")))
                rs.MoveNext()
            Loop
        End Using
        ' Each blocked keycard is printed as chip and serial joined by "-".
        Print("The access control blocks:", "SD370", "SELECT SDChid || '-' || SDSerialNumber FROM ACSkiBlockKeycard")
        Return 0
    End Function

    ''' <summary>Prints the first column of each row of the query.</summary>
    Private Sub Print(ByVal title As String, ByVal dsn As String, ByVal sql As String)
        Console.WriteLine(title)
        Using db As New GMDB
            Dim rs As GMDBResultSet = Nothing
            ' On a failed Init or query the error text is printed in place of the rows, and the
            ' next Print still runs.
            If Not db.Init(dsn) OrElse Not db.ExecuteQueryWithParameters(sql, rs, 0) Then Console.WriteLine("  " & GBGlobal.GB.Error.ToString()) : Return
            Do While Not rs.EOF
                ' CStr turns column 0 into text.
                Console.WriteLine("  " & CStr(rs.rdoColumns(0).Value))
                rs.MoveNext()
            Loop
        End Using
    End Sub

    ''' <summary>What a person does in the windows, each step on the window of its name once it is on top.</summary>
    Private Sub Steps(ByVal root As String, ByVal entry As String)
        ' Each Add queues one step. The queue is first in, first out, so steps for the same window
        ' run in the order added, each once that window is on top again.
        Dim script As New Script
        Select Case entry
            Case "ShowOrderList"
                ' The criteria lists: the orders of today's date, then before it; those sent to
                ' home, then the others. The first order opened: on its last tab (Tickets) its lines
                ' from today, then after it; a comment written and saved.
                script.Add("frmOrderList", Sub(f)
                                               Console.WriteLine("Orders listed: " & Grid(f).VisibleRows)
                                               Console.WriteLine("Order date criteria: " & Items(f, "GEcboOrderCrit") & "; sent to home: " & Items(f, "GEcboSendToHome"))
                                               ' GBDate's DateFormatString gives today's date in
                                               ' the form the screens read back.
                                               Find(f, "mskOrderDate").Text = New GBDate(Today).DateFormatString
                                               For Each code As String In {"4", "0"}
                                                   ' Choose sets the criterion by its code and returns
                                                   ' the label the list then shows, which is printed
                                                   ' with the count.
                                                   Dim label As String = Choose(f, "GEcboOrderCrit", code)
                                                   Click(f, "cmdList")
                                                   Console.WriteLine("Orders of an order date " & label & " today: " & Grid(f).VisibleRows)
                                               Next
                                               Click(f, "cmdClean")
                                               For Each code As String In {"0", "1"}
                                                   Dim label As String = Choose(f, "GEcboSendToHome", code)
                                                   Click(f, "cmdList")
                                                   Console.WriteLine("Orders sent to home " & label & ": " & Grid(f).VisibleRows & ", first " & Grid(f).Columns(1).Text)
                                               Next
                                               Click(f, "cmdClean")
                                               ' Opens the first order, so the next queued step,
                                               ' for mdiOrder, finds its window on top.
                                               Click(f, "cmdOpen")
                                           End Sub)
                script.Add("mdiOrder", Sub(f)
                                           Dim tabs As TabControl = Find(f, "SSTab1")
                                           ' The last tab is chosen by count rather than by a
                                           ' fixed index.
                                           tabs.SelectedIndex = tabs.TabCount - 1
                                           Find(f, "mskStartDate").Text = New GBDate(Today).DateFormatString
                                           For Each code As String In {"4", "2"}
                                               Dim label As String = Choose(f, "GEcboStartCrit", code)
                                               Click(f, "cmdList")
                                               Console.WriteLine("Order lines of a start date " & label & " today: " & Grid(f, "TList").VisibleRows)
                                           Next
                                           Click(f, "cmdClean")
                                           Find(f, "mskComment").Text = "Skis delivered at the hotel"
                                           Click(f, "cmdOK")
                                       End Sub)
                ' Runs only after the mdiOrder step and once frmOrderList is back on top.
                script.Add("frmOrderList", Sub(f) Click(f, "cmdClose"))
            Case "ShowPayOrderList"
                ' A payment order for the customer code typed in the criteria, then one for a
                ' customer picked in the customer list.
                For Each pick As String() In {New String() {"010000002", "55"}, New String() {"", "70"}}
                    ' Taken into locals inside the loop, so each lambda keeps its own pass's code
                    ' and amount.
                    Dim code As String = pick(0), amount As String = pick(1)
                    script.Add("frmPaymentOrderList", Sub(f)
                                                          Console.WriteLine("Payment orders listed: " & Grid(f).VisibleRows)
                                                          ' On the second pass the code is empty, so the
                                                          ' criteria are skipped, the client code is cleared
                                                          ' and cmdNew leads to the customer list step queued
                                                          ' below.
                                                          If code <> "" Then
                                                              ' The payment date criteria, with the customer's code: today's
                                                              ' date, then after it.
                                                              Console.WriteLine("Payment date criteria: " & Items(f, "GEcboPayCrit"))
                                                              Find(f, "mskClientCode").Text = code
                                                              Find(f, "mskPayDate").Text = New GBDate(Today).DateFormatString
                                                              For Each criterion As String In {"4", "2"}
                                                                  Dim label As String = Choose(f, "GEcboPayCrit", criterion)
                                                                  Click(f, "cmdList")
                                                                  Console.WriteLine("Payment orders of a payment date " & label & " today: " & Grid(f).VisibleRows)
                                                              Next
                                                              Click(f, "cmdClean")
                                                          End If
                                                          Find(f, "mskClientCode").Text = code
                                                          Click(f, "cmdNew")
                                                      End Sub)
                    ' Queued only on the second pass, between the list's step and the payment
                    ' order's, matching the window that cmdNew opens when no code was typed.
                    If code = "" Then script.Add("frmClientList", Sub(f)
                                                                      Find(f, "GMaskName").Text = "Martin"
                                                                      Click(f, "cmdFind")
                                                                      Click(f, "cmdOpen")
                                                                  End Sub)
                    script.Add("mdiPaymentOrder", Sub(f)
                                                      ' Late-bound through CObj, since SelectedIndex is
                                                      ' set on the suite's control itself.
                                                      CObj(Find(f, "GcboPayType")).SelectedIndex = 0
                                                      Find(f, "mskAmount").Text = amount
                                                      Click(f, "cmdOK")
                                                  End Sub)
                Next
                script.Add("frmPaymentOrderList", Sub(f) Click(f, "cmdClose"))
            Case "ShowFamily"
                ' The family Martin opened from the list, its mailing box ticked and saved; then a
                ' new family, Durand, with Durand Paul as its head.
                script.Add("frmFamilyList", Sub(f)
                                                Click(f, "cmdList")
                                                Console.WriteLine("Families listed: " & Grid(f).VisibleRows)
                                                ' Opens the first family listed. The only one added
                                                ' in Run is F01, Martin.
                                                Click(f, "cmdOpen")
                                            End Sub)
                script.Add("mdiFamily", Sub(f)
                                            CType(Find(f, "chkMailing"), CheckBox).CheckState = CheckState.Checked
                                            Click(f, "cmdOK")
                                        End Sub)
                script.Add("frmFamilyList", Sub(f) Click(f, "cmdNew"))
                script.Add("mdiFamily", Sub(f)
                                            Find(f, "mskLabel").Text = "Durand"
                                            ' cmdAdd on the new family leads to the frmMember step
                                            ' queued next.
                                            Click(f, "cmdAdd")
                                        End Sub)
                ' Durand Paul picked by the search; then his code typed over it, and the box left for the
                ' head-of-family box.
                script.Add("frmMember", Sub(f) Click(f, "cmdClient"))
                script.Add("frmClientList", Sub(f)
                                                Find(f, "GMaskName").Text = "Durand"
                                                Click(f, "cmdFind")
                                                Click(f, "cmdOpen")
                                            End Sub)
                script.Add("frmMember", Sub(f)
                                            Console.WriteLine("Member searched: " & Find(f, "txtClientCode").Text & " " & Find(f, "txtClientName").Text)
                                            ' The code is cleared and then typed again, so the
                                            ' change reaches the control as an edit.
                                            Find(f, "txtClientCode").Text = ""
                                            Find(f, "txtClientCode").Text = "010000002"
                                            Find(f, "chkFamilyChef").Select()
                                            Console.WriteLine("Member typed: " & Find(f, "txtClientCode").Text & " " & Find(f, "txtClientName").Text)
                                            CType(Find(f, "chkFamilyChef"), CheckBox).Checked = True
                                            Click(f, "cmdOK")
                                        End Sub)
                ' Saves the new family once frmMember has closed and mdiFamily is on top again.
                script.Add("mdiFamily", Sub(f) Click(f, "cmdOK"))
                script.Add("frmFamilyList", Sub(f) Click(f, "cmdClose"))
            Case "ShowArchiveOrder"
                script.Add("frmArchiveOrder", Sub(f) Click(f, "cmdOK"))
            Case "ShowCommuteDB"
                ' To the local database and back.
                script.Add("frmCommuteDB", Sub(f)
                                               ' cmdOK is clicked twice, and IsLocalDB is printed
                                               ' after each click so the two switches show.
                                               Click(f, "cmdOK")
                                               Console.WriteLine("Local database: " & New DallaBex.GGCGlobal().GGC.IsLocalDB())
                                               Click(f, "cmdOK")
                                               Console.WriteLine("Local database: " & New DallaBex.GGCGlobal().GGC.IsLocalDB())
                                               Click(f, "cmdCancel")
                                           End Sub)
            Case "ShowLimitList"
                ' The saved search DUR opened and given a criterion: the customer's name (26.1),
                ' equal to (27.2) Durand; saved. Then the customer list with DUR.
                script.Add("frmLimitList", Sub(f)
                                               Console.WriteLine("Limits listed: " & Grid(f).VisibleRows)
                                               Click(f, "cmdOpen")
                                           End Sub)
                script.Add("frmLimit", Sub(f) Click(f, "cmdAdd"))
                script.Add("frmLimitCriteria", Sub(f)
                                                   Dim criteria As ComboBox = Find(f, "cmbCriteria")
                                                   Console.WriteLine("Criteria offered: " & criteria.Items.Count & ", first " & criteria.GetItemText(criteria.Items(0)))
                                                   ' FindStringExact gives -1 when no item matches,
                                                   ' which leaves nothing selected.
                                                   criteria.SelectedIndex = criteria.FindStringExact("26.1")
                                                   ' Prints the comparison list's labels and the one
                                                   ' shown after the criterion was chosen.
                                                   Console.WriteLine("Comparisons offered: " & Items(f, "GEComparison") & ", chosen " & Find(f, "GEComparison").Controls.OfType(Of ComboBox)().First().Text)
                                                   Find(f, "txtVal").Text = "Durand"
                                                   Click(f, "cmdOK")
                                               End Sub)
                script.Add("frmLimit", Sub(f)
                                           ' Shows how many criteria DUR now holds, with columns 0
                                           ' and 2 of the first.
                                           Console.WriteLine("Criteria of DUR: " & Grid(f, "List").VisibleRows & ", " & Grid(f, "List").Columns(0).Text & " " & Grid(f, "List").Columns(2).Text)
                                           Click(f, "cmdOK")
                                       End Sub)
                script.Add("frmLimitList", Sub(f) Click(f, "cmdClose"))
                script.Add("frmClientList", Sub(f)
                                                ' Sets the saved search through the suite's
                                                ' selector, so cmdFind lists only the customers it
                                                ' selects.
                                                CType(Find(f, "GSelLimit"), GXSelector.GSelector).Code = "DUR"
                                                Click(f, "cmdFind")
                                                Console.WriteLine("Customers of the saved search DUR: " & Grid(f).VisibleRows & ", first " & Grid(f).Columns(0).Text & " " & Grid(f).Columns(1).Text)
                                                Click(f, "cmdClose")
                                            End Sub)
            Case "ShowWebLogin"
                script.Add("frmWebLogin", Sub(f)
                                              Find(f, "txtUser").Text = "hotel.alpina"
                                              Find(f, "txtCashDesk").Text = "01"
                                              Click(f, "cmdOK")
                                          End Sub)
            Case "ShowCreateMultiCards"
                script.Add("frmBadgeUpdateMulti", Sub(f)
                                                      ' Prints the card system, card type and contract the
                                                      ' window starts with, before any change.
                                                      Console.WriteLine("Card system " & Find(f, "cboCardSystem").Text & ", card type " & Find(f, "cboCardType").Text & ", contract " & Find(f, "cboContract").Text)
                                                      Find(f, "mskClientName").Text = "Ski club"
                                                      CType(Find(f, "cboCardType"), ComboBox).SelectedIndex = 1
                                                      CObj(Find(f, "GcmbTicket")).SelectedIndex = 0
                                                      Find(f, "mskEndDate").Text = New GBDate(Today.AddYears(1)).DateFormatString
                                                      ' This quantity is what outList's TicketQuantity
                                                      ' reports after cmdOK.
                                                      Find(f, "GTicketQuantity").Text = "3"
                                                      Click(f, "cmdOK")
                                                  End Sub)
            Case Else
                ShowClientSteps(script, root)
        End Select
    End Sub

    ''' <summary>
    ''' One customer's sheet from the search, saved with its mailing box flipped. Then the second
    ''' sheet for the card work: created, blocked and unblocked, with the photo window checked.
    ''' </summary>
    Private Sub ShowClientSteps(ByVal script As Script, ByVal root As String)
        script.Add("frmClientList", Sub(f)
                                        Find(f, "GMaskName").Text = "Durand"
                                        Click(f, "cmdFind")
                                        Console.WriteLine("Search Durand: " & Grid(f).VisibleRows & " customer(s), first " & Grid(f).Columns(0).Text & " " & Grid(f).Columns(1).Text)
                                        Click(f, "cmdOpen")
                                    End Sub)
        script.Add("mdiClient", Sub(f)
                                    Dim mailing As CheckBox = Find(f, "chkMailing")
                                    Console.WriteLine("Sheet " & f.Text & ": " & Find(f, "mskName").Text & " " & Find(f, "mskSurname").Text & ", mailing " & mailing.Checked)
                                    ' The sale history of the day pass's accounting date, then all of it again.
                                    CType(Find(f, "SSTab"), TabControl).SelectedIndex = 3
                                    Console.WriteLine("Accounting date criteria: " & Items(f, "GEcboAccCrit"))
                                    ' Ten days ago is the accounting date of the DAY sale added in
                                    ' Run, so criterion 4 is tried against that date.
                                    Find(f, "mskAccDate").Text = New GBDate(Today.AddDays(-10)).DateFormatString
                                    Dim label As String = Choose(f, "GEcboAccCrit", "4")
                                    Click(f, "cmdList")
                                    Console.WriteLine("Sales of an accounting date " & label & " " & Find(f, "mskAccDate").Text & ": " & Grid(f, "TDBGridSale").VisibleRows & ", " & Grid(f, "TDBGridSale").Columns(0).Text)
                                    Click(f, "cmdClean")
                                    Console.WriteLine("Sales after Clean: " & Grid(f, "TDBGridSale").VisibleRows)
                                    ' Flips whatever the sheet loaded, so the customer printout at
                                    ' the end shows the saved change.
                                    mailing.CheckState = If(mailing.Checked, CheckState.Unchecked, CheckState.Checked)
                                    Click(f, "cmdOK")
                                End Sub)
        script.Add("frmClientList", Sub(f)
                                        ' The card that the printer's reader will find.
                                        Dim folder As String = Path.Combine(root, "Spool", "CardPrinter")
                                        Directory.CreateDirectory(folder)
                                        File.WriteAllText(Path.Combine(folder, "card.txt"), NewCard)
                                        Click(f, "cmdOpen")
                                    End Sub)
        script.Add("mdiClient", Sub(f)
                                    CType(Find(f, "SSTab"), TabControl).SelectedIndex = 2
                                    ' Tab 2 holds the card grid. cmdCreate leads to the
                                    ' frmBadgeUpdate step.
                                    Click(f, "cmdCreate")
                                End Sub)
        script.Add("frmBadgeUpdate", Sub(f)
                                         Find(f, "mskEndDate").Text = New GBDate(Today.AddYears(1)).DateFormatString
                                         Click(f, "cmdOK")
                                     End Sub)
        script.Add("mdiClient", Sub(f)
                                    ' Column 2 of TDBGridHisto is printed as the current card
                                    ' after creation.
                                    Console.WriteLine("Cards of the sheet: " & Grid(f, "TDBGridHisto").VisibleRows & ", current " & Grid(f, "TDBGridHisto").Columns(2).Text)
                                    Click(f, "cmdBlock")
                                End Sub)
        script.Add("frmBadgeBlocked", Sub(f) Click(f, "cmdOK"))
        ' Block the card in the access control as well.
        script.Add("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)
        ' Unblocked again, here and in the access control; then the photo window of the first tab.
        script.Add("mdiClient", Sub(f)
                                    ' The SD370 blocks are printed before and after the second
                                    ' cmdBlock, which unblocks the card.
                                    Print("The access control blocks:", "SD370", "SELECT SDChid || '-' || SDSerialNumber FROM ACSkiBlockKeycard")
                                    Click(f, "cmdBlock")
                                    Print("Unblocked; the access control blocks:", "SD370", "SELECT SDChid || '-' || SDSerialNumber FROM ACSkiBlockKeycard")
                                    CType(Find(f, "SSTab"), TabControl).SelectedIndex = 0
                                    Click(f, "cmdCapture")
                                End Sub)
        ' Matched through the type name Form, since a plain Form's type name is Form whatever its
        ' Name.
        script.Add("Form", Sub(f)
                               Console.WriteLine("Photo window: " & f.Text)
                               f.Close()
                           End Sub)
        script.Add("mdiClient", Sub(f) Click(f, "cmdCancel"))
        script.Add("frmClientList", Sub(f) Click(f, "cmdClose"))
    End Sub

    Private Function Find(ByVal f As Form, ByVal name As String) As Control
        ' Searches child controls at every depth. Index 0 throws when the name is absent, and that
        ' exception stops the step.
        Return f.Controls.Find(name, True)(0)
    End Function

    Private Function Grid(ByVal f As Form, Optional ByVal name As String = "TDBGrid1") As C1.Win.C1TrueDBGrid.C1TrueDBGrid
        ' The default name TDBGrid1 is the list grid that most list windows are read through here.
        Return CType(Find(f, name), C1.Win.C1TrueDBGrid.C1TrueDBGrid)
    End Function

    Private Sub Click(ByVal f As Form, ByVal name As String)
        ' PerformClick raises the button's Click as a mouse click would.
        CType(Find(f, name), Button).PerformClick()
    End Sub

    ''' <summary>The labels of a list of the suite (GXComboBox), such as a criteria list.</summary>
    Private Function Items(ByVal f As Form, ByVal name As String) As String
        ' Reads the first ComboBox inside the suite's control and joins its items with single
        ' spaces.
        Return String.Join(" ", Find(f, name).Controls.OfType(Of ComboBox)().First().Items.Cast(Of Object)())
    End Function

    ''' <summary>Chooses the item of a code in a list of the suite; gives its label.</summary>
    Private Function Choose(ByVal f As Form, ByVal name As String, ByVal code As String) As String
        ' BoundText is set late-bound. The label is then read from the inner ComboBox's Text.
        CObj(Find(f, name)).BoundText = code
        Return Find(f, name).Controls.OfType(Of ComboBox)().First().Text
    End Function

    ''' <summary>
    ''' Runs each step on the window named for it once that window is the last one open; a step
    ''' runs from the window's messages, so a dialog it opens lets the next steps run.
    ''' </summary>
    Private Class Script
        ''' <summary>
        ''' Pairs of a window's Name or type name with the action for it, taken in the order added.
        ''' </summary>
        Private ReadOnly Pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
        ''' <summary>
        ''' Ticks every 500 ms.
        ''' </summary>
        Private WithEvents Clock As New Timer With {.Interval = 500}

        Public Sub Add(ByVal window As String, ByVal act As Action(Of Form))
            Pending.Enqueue(New KeyValuePair(Of String, Action(Of Form))(window, act))
            ' Start on every Add. Starting a timer that is already running leaves it running.
            Clock.Start()
        End Sub

        Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
            Dim top As Form = Nothing
            ' The last visible form in Application.OpenForms is treated as the top one, OpenForms
            ' holding forms in the order they opened.
            For Each f As Form In Application.OpenForms
                If f.Visible Then top = f
            Next
            ' Stops the timer when the queue is empty. A later Add starts it again.
            If Pending.Count = 0 Then Clock.Stop() : Return
            ' When no form is visible or the top form matches neither by Name nor by type name,
            ' the step waits for a later tick.
            If top Is Nothing OrElse (top.Name <> Pending.Peek().Key AndAlso top.GetType().Name <> Pending.Peek().Key) Then Return
            Dim act As Action(Of Form) = Pending.Dequeue().Value
            ' The step is dequeued before it runs. BeginInvoke posts it to the form's messages, so
            ' this tick returns at once and later ticks can look for the next step.
            top.BeginInvoke(act, top)
        End Sub
    End Class

    Private Function Fail(ByVal what As String) As Integer
        ' Prints which step failed with GB.Error's text. The 1 returned becomes Main's exit code
        ' through Run.
        Console.WriteLine(what & " failed: " & GBGlobal.GB.Error.ToString())
        Return 1
    End Function
End Module
