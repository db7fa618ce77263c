Imports C1.Win.C1TrueDBGrid

''' <summary>
''' A workstation of its own, as the host sets it up (company 1, cashier ANNA, the card printer of
''' stubs/GDeviceHosts, the access control on), SydeLor's Init once, and two customers: Martin
''' Anna (cards 3-4002000111 and 3-4002000333, two sales, two permissions used, an order and a
''' payment order) and Durand Paul (card 3-4002000222), with the limit DUR (name Durand).
''' </summary>
Public Class SydeLorFixture
    Implements IDisposable

    ''' <summary>
    ''' The data source names handed to PutAside along with the three path settings; GDevice is
    ''' among them and is made again under Root further down.
    ''' </summary>
    Private ReadOnly _dsns() As String = {"DallaBex", "DallaBexLocal", "GData", "GSafe", "GDevice", "GGQuery", "GCard", "SD370", "GDCBlock", "GDCRide", "GDCBedDay", "GDCReservation", "GDCComm"}
    ''' <summary>
    ''' A fresh folder per fixture: the temp path plus the first 8 of the 32 hex digits of a new
    ''' GUID. The files the workstation is given are placed under it, and Dispose deletes it.
    ''' </summary>
    Public ReadOnly Root As String = Path.Combine(Path.GetTempPath(), "sydelortest" & Guid.NewGuid().ToString("N").Substring(0, 8))
    ''' <summary>
    ''' Made once per fixture and shared by every test of SydeLorTests; tests that change its state
    ''' put it back in a Finally block.
    ''' </summary>
    Public ReadOnly GWGC As SydeLor.GSydeLor = New SydeLor.GWGCGlobal().GWGC
    Public ReadOnly GGC As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
    Private ReadOnly _putAside As PutAside

    Public Sub New()
        ' The screens read back the dates they show as dd/mm/yyyy, in the suite's own locale.
        Globalization.CultureInfo.DefaultThreadCurrentCulture = New Globalization.CultureInfo("fr-FR")
        ' DefaultThreadCurrentCulture covers threads that have set no culture of their own; the
        ' constructing thread is set too, and each test does the same in its own constructor.
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
        ' The spool folder under Root; CmdCreate_MakesACard writes the next card number into its
        ' CardPrinter subfolder, the name given to the printer below.
        Environment.SetEnvironmentVariable("GDEVICE_SPOOL", Path.Combine(Root, "Spool"))
        ' Given Root, the path settings and the data source names; it is disposed in Dispose
        ' before Root is deleted.
        _putAside = New PutAside(Root, {"G7Path", "GPath", "GLocalPath"}, _dsns)
        Dim bin As String = AppDomain.CurrentDomain.BaseDirectory
        ' ini, LocalIni, ModelDB and Model\ActionPad are made empty; the copies below fill the
        ' first three.
        For Each folder As String In {"ini", "LocalIni", "ModelDB", Path.Combine("Model", "ActionPad")}
            Directory.CreateDirectory(Path.Combine(Root, folder))
        Next
        File.Copy(Path.Combine(bin, "DB", "GData.ini"), Path.Combine(Root, "ini", "GData.ini"))
        File.Copy(Path.Combine(bin, "GSDControl.ini"), Path.Combine(Root, "ini", "GSDControl.ini"))
        ' The access control type is written into the copy under Root, so the output folder's own
        ' file stays as it was.
        Call New GConfig(Path.Combine(Root, "ini", "GSDControl.ini")).WriteInteger("AccessControl", "Type", 1)
        For Each name As String In {"DallaBex.ini", "SydeLor.ini", "GDevice.ini"}
            File.Copy(Path.Combine(bin, name), Path.Combine(Root, "LocalIni", name))
        Next
        File.Copy(Path.Combine(bin, "ModelDB", "DallaBex.mdb"), Path.Combine(Root, "ModelDB", "DallaBex.mdb"))
        ' The forms' pictures, blank placeholders here.
        Directory.CreateDirectory(Path.Combine(Root, "Picture"))
        ' Every file of the output's Picture folder is copied by name into Root\Picture.
        For Each picture As String In Directory.GetFiles(Path.Combine(bin, "Picture"))
            File.Copy(picture, Path.Combine(Root, "Picture", Path.GetFileName(picture)))
        Next
        ' GDevice.ini gets one printer of type Other named CardPrinter, and company 1's support
        ' CARD is sent to printer 1 with the card-production paper source, written as "1,<value>".
        Dim device As New GConfig(Path.Combine(Root, "LocalIni", "GDevice.ini"))
        device.WriteInteger("Device", "NumberOfPrinter", 1)
        device.WriteInteger("Printer1", "Type", CShort(GDevice.GDeclaration.EPrinterType.Other))
        device.WriteString("Printer1", "Name", "CardPrinter")
        device.WriteInteger("Device", "NumberOfCompany", 1)
        device.WriteString("Company1", "Company", "1")
        device.WriteString("Company1", "CARD", "1," & CInt(GDevice.GDeclaration.EPaperSource.ePrintedCardProductionList))
        ' GDevice's database is made as an Access data source at Root\DB\GDevice.MDB and saved;
        ' its PrinterType row then maps type Other to the class GDeviceHosts.StandInPrinter by
        ' name.
        GDsn.MakeDsnAccess("GDevice", Path.Combine(Root, "DB", "GDevice.MDB")).Save(False)
        Execute("GDevice", "INSERT INTO PrinterType (Code, Label, Driver) VALUES (@p0, 'Stand-in', 'GDeviceHosts.StandInPrinter')", CInt(GDevice.GDeclaration.EPrinterType.Other))

        ' Errors are kept in GB.Error instead of shown in message boxes, so a failing call returns
        ' False and the assertion message carries the cause.
        GBGlobal.GB.SetNoMsgBoxForError()
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        ' AndAlso stops at the first failure: RepairServices runs only after Init succeeds, and
        ' the message is whatever error came first.
        Assert.True(gd.Init() AndAlso gd.RepairServices(), GBGlobal.GB.Error.ToString())
        Dim company As New GData.GCompany
        company.Code.Value = "1" : company.Name.Value = "Ski area"
        ' Init runs only if AddNew succeeded.
        Assert.True(company.AddNew(True) AndAlso company.Init(True), GBGlobal.GB.Error.ToString())
        Dim support As New GData.GSupport
        ' The support CARD, the code that the device configuration above sends to the card
        ' printer.
        support.CompanyCode.Value = "1" : support.Code.Value = "CARD" : support.Label.Value = "Card"
        Assert.True(support.AddNew(True), GBGlobal.GB.Error.ToString())
        Assert.True((New GDevice.GDevGlobal()).GDev.Init(), GBGlobal.GB.Error.ToString())
        ' SydeLor's Init runs once here, after GData and GDevice have been initialised, and is
        ' shared by every test.
        Assert.True(GWGC.Init(), GBGlobal.GB.Error.ToString())
        ' Cash desk 01 is the prefix of new customer codes: with LastClientCode 9 the next
        ' customer becomes 010000010.
        GGC.CompanyCode.Value = "1" : GGC.CashDeskCode.Value = "01" : GGC.UserCode.Value = "ANNA"
        ' The card system is stored as the decimal text of ECSSell's value.
        GGC.CConfig.CardSystemCode.Value = CStr(CInt(GGCardSystem.GDeclaration.ECardSystem.ECSSell))

        ' Martin Anna with two cards and Durand Paul with one; these codes, names and card numbers
        ' are the ones the tests search by and assert.
        AddClient("010000001", "Martin", "Anna", "3-4002000111", "3-4002000333")
        AddClient("010000002", "Durand", "Paul", "3-4002000222")
        ' Anna's sales: one on each card, ten and forty days ago.
        For Each sale As Object() In {New Object() {1, "3-4002000111", -10}, New Object() {2, "3-4002000333", -40}}
            ' Each array is internal reference, card number and day offset; @p1, the sale's day,
            ' fills both the accounting and the operation date. Both sales belong to cash state 7
            ' and cost 40.
            Execute(GGC.DSN, "INSERT INTO ClientSaleOperation (CompanyCode, CashState_InternalRef, InternalRef, ClientCompanyCode, ClientCode, AccountingDate, OperationDate, TicketCode, TicketUsage, TicketLabel, TicketQuantity, TicketPrice, RateTax, Amount, TaxAmount, PriceGroupCode)" &
                    " VALUES ('1', 7, @p0, '1', '010000001', @p1, @p1, 'DAY', 1, 'Day pass', 1, 40, 0, 40, 0, 'STAND')", sale(0), Today.AddDays(sale(2)))
            ' The CARD detail ties each sale to its card number;
            ' CmdList_FiltersTheSaleHistoryByCard filters by 3-4002000111 and must keep sale 1
            ' only.
            Execute(GGC.DSN, "INSERT INTO ClientSaleMoreInfo (ClientSaleOperation_CompanyCode, ClientSaleOperation_CashStateRef, ClientSaleOperation_InternalRef, Info, MoreInfoCode, NumOrder) VALUES ('1', '7', @p0, @p1, 'CARD', 1)", sale(0), sale(1))
        Next
        ' Two permissions of Anna's first card at the access control, last used ten and forty days ago.
        For Each permission As Object() In {New Object() {"1_1_1", "DAY", -10}, New Object() {"1_1_2", "WEEK", -40}}
            ' Each permission sits on chip 3 and serial 4002000111, the two parts of the card
            ' number 3-4002000111 as the access-control tables store them; LastUseDate equals the
            ' start date, ten or forty days back, and validity runs to sixty days ahead.
            ' CmdConso's span from twenty days back to today takes DAY and leaves out WEEK.
            Execute("SD370", "INSERT INTO ACSkiPermission (PermissionId, SDChid, SDSerialNumber, CompanyCode, TicketCode, TicketUsage, SDCustomerType, SDValidity, StartValidityDate, EndValidityDate, LastUseDate, IsDeposit) VALUES (@p0, 3, '4002000111', '1', @p1, 1, 1, 1, @p2, @p3, @p2, 0)",
                    permission(0), permission(1), Today.AddDays(permission(2)), Today.AddDays(60))
        Next
        ' Anna's order 010000000001 of today, with one line starting today; the order and payment
        ' lists find it by her code or by today's date.
        Dim order As New DallaBex.GOrder
        order.CompanyCode.Value = "1" : order.Code.Value = "010000000001" : order.Client_Code.Value = "010000001" : order.OrderDate.Value = Today
        Assert.True(order.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim line As New DallaBex.GSOOrder
        line.CompanyCode.Value = "1" : line.InternalRef = GBGlobal.GB.InternalRef() : line.OrderCompanyCode.Value = "1" : line.Order_Code.Value = order.Code.Value
        line.ClientCompanyCode.Value = "1" : line.Client_Code.Value = "010000001" : line.TicketLabel.Value = "Day pass" : line.Quantity = 1 : line.StartValidityDate.Value = Today
        Assert.True(line.AddNew(True), GBGlobal.GB.Error.ToString())
        ' The payment order carries the same code as the order, 010000000001, and is dated today
        ' for 40 EUR.
        Dim payment As New DallaBex.GPaymentOrder
        payment.CompanyCode.Value = "1" : payment.Code.Value = "010000000001" : payment.Client_Code.Value = "010000001" : payment.Amount.Value = 40 : payment.PaymentDate.Value = Today : payment.CurrencyCode.Value = "EUR" : payment.Currency_CompanyCode.Value = "1"
        Assert.True(payment.AddNew(True), GBGlobal.GB.Error.ToString())
        ' The saved customer search DUR: name equal to Durand, used by Search_ByLimit.
        Dim limit As New DallaBex.GLimit
        limit.CompanyCode.Value = "1" : limit.Code.Value = "DUR" : limit.Label.Value = "Durand" : limit.CriteriaTypeCode = DallaBex.GDeclaration.ERefCriteriaType.ERCTClient
        Assert.True(limit.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim criterion As New DallaBex.GLimitCriteria
        criterion.CompanyCode.Value = "1" : criterion.Limit_Code.Value = "DUR" : criterion.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAClientName
        criterion.Comparison = DallaBex.GDeclaration.EComparison.ECEgal : criterion.Val.Value = "Durand"
        Assert.True(GGC.AddNewLimitCriteria(criterion, True), GBGlobal.GB.Error.ToString())
    End Sub

    ''' <summary>
    ''' Each card is valid from today for one year under the card system ECSSell; with no card given
    ''' only the customer is added. The multiple-card setting shows as optMoreCard checked on the
    ''' sheet.
    ''' </summary>
    Public Sub AddClient(ByVal code As String, ByVal name As String, ByVal surname As String, ByVal ParamArray cards() As String)
        Dim client As New DallaBex.GClient
        client.CompanyCode.Value = "1" : client.Code.Value = code : client.Name.Value = name : client.SurName.Value = surname : client.Town.Value = "Tignes"
        client.CardQuantity = DallaBex.GDeclaration.ECardQuantity.ECQMoreCard
        Assert.True(client.AddNew(True), GBGlobal.GB.Error.ToString())
        For Each serial As String In cards
            Dim card As New DallaBex.GBadgeHisto
            card.CompanyCode.Value = "1" : card.Client_Code.Value = code : card.NumBadge.Value = serial
            card.Valid.Value = True : card.DeliveryDate.Value = Today : card.EndValidityDate.Value = Today.AddYears(1)
            card.CardSystemCode = GGCardSystem.GDeclaration.ECardSystem.ECSSell
            Assert.True(card.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
    End Sub

    ''' <summary>The family of that code, label and type (* for none), the customer its head.</summary>
    Public Sub AddFamily(ByVal code As String, ByVal label As String, ByVal type As String, ByVal head As String)
        ' The family is added before its head; AndAlso adds the member only when the family was
        ' added, and the assertion stops the test on either failure.
        Dim family As New DallaBex.GFamily
        family.CompanyCode.Value = "1" : family.Code.Value = code : family.Label.Value = label : family.FamilyType_ListCode.Value = type
        Dim member As New DallaBex.GMember
        member.CompanyCode.Value = "1" : member.Family_Code.Value = code : member.Client_Code.Value = head : member.FamilyChef.Value = True
        Assert.True(family.AddNew(True) AndAlso member.AddNew(True), GBGlobal.GB.Error.ToString())
    End Sub

    Public Sub Execute(ByVal dsn As String, ByVal sql As String, ByVal ParamArray values() As Object)
        ' A new connection per call, disposed by Using; the values fill the parameters in order,
        ' @p0 first, and any failure ends the test with GB.Error.
        Using db As New GMDB
            Assert.True(db.Init(dsn) AndAlso db.ExecuteQueryWithParameters(sql, values), GBGlobal.GB.Error.ToString())
        End Using
    End Sub

    ''' <summary>The first column of each row of the query.</summary>
    Public Function Query(ByVal dsn As String, ByVal sql As String, ByVal ParamArray values() As Object) As List(Of String)
        ' An empty result gives an empty list, which Assert.Empty checks in several tests; each
        ' value is turned to text with CStr, so concatenations done in SQL come back as one string
        ' per row.
        Dim rows As New List(Of String)
        Dim rs As GMDBResultSet = Nothing
        Using db As New GMDB
            Assert.True(db.Init(dsn) AndAlso db.ExecuteQueryWithParameters(sql, rs, 0, values), GBGlobal.GB.Error.ToString())
            Do While Not rs.EOF
                rows.Add(CStr(rs.rdoColumns(0).Value))
                rs.MoveNext()
            Loop
        End Using
        Return rows
    End Function

    ''' <summary>
    ''' The connections are closed before PutAside is disposed and Root deleted.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        GWGC.DisconnectAll()
        Call New GData.GDGlobal().GD.DisconnectDB()
        Torvozo.Internationalization.ResourceFileManager.MyInstance.Dispose()
        _putAside.Dispose()
        Try
            ' An IOException, such as a file still in use, leaves the folder behind instead of
            ' failing the fixture's teardown.
            Directory.Delete(Root, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>
''' Works the program's windows as a person would: each step acts on the window of its name once
''' that window is the last one open, from the window's messages (so a dialog it opens lets the
''' next steps run). A step that waits 30 seconds closes the windows and fails the test.
''' </summary>
Public Class Script
    ''' <summary>
    ''' Steps wait first in, first out; one is taken off only when its window is on top, so a window
    ''' name is queued once for each time the window must be handled.
    ''' </summary>
    Private ReadOnly _pending As New Queue(Of KeyValuePair(Of String, Action(Of Form)))
    ''' <summary>
    ''' A Tick timer runs on the message loop, which keeps turning while the code under test is held
    ''' in one of its windows, so the script goes on meanwhile.
    ''' </summary>
    Private WithEvents Clock As New Timer With {.Interval = 300}
    ''' <summary>
    ''' Ticks without a matching window since the last step; multiplied by the 300 ms interval it
    ''' gives the time waited.
    ''' </summary>
    Private _waited As Integer
    ''' <summary>
    ''' Nothing until a step throws or the wait runs out; only the first cause is kept.
    ''' </summary>
    Public Stuck As String

    ''' <summary>
    ''' Queues a step and starts the clock, returning itself so steps chain. Steps are queued before
    ''' the call that opens the first window, since that call returns only after its windows close.
    ''' </summary>
    Public Function [On](ByVal window As String, ByVal act As Action(Of Form)) As Script
        _pending.Enqueue(New KeyValuePair(Of String, Action(Of Form))(window, act))
        Clock.Start()
        Return Me
    End Function

    Private Sub Clock_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Clock.Tick
        ' The top window is the last visible form in Application.OpenForms, whose order is the
        ' order of opening, so a dialog counts over the window that opened it.
        Dim top As Form = Nothing
        For Each f As Form In Application.OpenForms
            If f.Visible Then top = f
        Next
        ' Nothing left to do and no window open: the clock stops until the next On.
        If _pending.Count = 0 And top Is Nothing Then Clock.Stop() : Return
        ' A step matches by the form's Name or by its type's name, which is how generic windows
        ' such as Form or MessageBoxForm are met.
        If top IsNot Nothing AndAlso _pending.Count > 0 AndAlso (top.Name = _pending.Peek().Key OrElse top.GetType().Name = _pending.Peek().Key) Then
            _waited = 0
            Dim act As Action(Of Form) = _pending.Dequeue().Value
            ' BeginInvoke posts the step instead of running it inside the tick, so a step that
            ' opens a dialog stays in its own call while later ticks still come and serve the
            ' dialog's step.
            top.BeginInvoke(New Action(Sub()
                                           Try
                                               act(top)
                                           Catch ex As Exception
                                               ' An exception ends only this step; its text is kept
                                               ' as Stuck, and the windows left open are closed
                                               ' once the wait runs out.
                                               If Stuck Is Nothing Then Stuck = ex.ToString()
                                           End Try
                                       End Sub))
        ElseIf _waited * Clock.Interval >= 20000 Then
            ' Reached once 67 idle ticks have been counted (67 x 300 = 20100 ms, the first
            ' multiple of 300 from 20000 up). The message names the awaited window, or nothing,
            ' then the top window's name, type name and caption, or no window.
            If Stuck Is Nothing Then Stuck = If(_pending.Count = 0, "nothing", _pending.Peek().Key) & " awaited, " & If(top Is Nothing, "no window", top.Name & " " & top.GetType().Name & " " & top.Text) & " open"
            ' The counter is not reset here, so each following tick closes the next top window
            ' until none is left and the held Show call returns; with no window the queue is
            ' emptied so the clock can stop.
            If top IsNot Nothing Then top.Close() Else _pending.Clear()
        Else
            ' Counts another idle tick.
            _waited += 1
        End If
    End Sub

    ''' <summary>Ends the waiting once the test is over, so that no later test's window is closed.</summary>
    Public Sub [Stop]()
        ' A step still queued when a test ends would otherwise act on a window of the next test.
        Clock.Stop()
    End Sub

    Public Shared Function Find(Of T As Control)(ByVal f As Form, ByVal name As String) As T
        ' Controls.Find with True searches all nested containers, and the first match is taken. No
        ' match throws IndexOutOfRangeException and a wrong type InvalidCastException, both caught
        ' by the running step.
        Return CType(f.Controls.Find(name, True)(0), T)
    End Function

    Public Shared Sub Click(ByVal f As Form, ByVal name As String)
        ' PerformClick raises Click only when the button can be selected, so a click on a disabled
        ' or hidden button does nothing.
        Find(Of Button)(f, name).PerformClick()
    End Sub

    ''' <summary>The texts of a column of the grid's rows.</summary>
    Public Shared Function Rows(ByVal f As Form, ByVal grid As String, ByVal column As Integer) As String()
        ' Only the rows counted by VisibleRows are read, each as the cell text of the column; an
        ' empty grid gives an empty array, which String.Join turns into "".
        Dim g As C1TrueDBGrid = Find(Of C1TrueDBGrid)(f, grid)
        Dim texts As New List(Of String)
        For i As Integer = 0 To g.VisibleRows - 1
            texts.Add(g.Columns(column).CellText(i))
        Next
        Return texts.ToArray()
    End Function
End Class

''' <summary>
''' xUnit makes a new instance for each test, with a new Script, while the SydeLorFixture is made
''' once and shared by all of them.
''' </summary>
Public Class SydeLorTests
    Implements IClassFixture(Of SydeLorFixture), IDisposable

    Private ReadOnly _fixture As SydeLorFixture
    Private ReadOnly _script As New Script

    ''' <summary>
    ''' Each test sets the culture on the thread it runs on, so dates typed and read back match the
    ''' fr-FR format.
    ''' </summary>
    Public Sub New(ByVal fixture As SydeLorFixture)
        _fixture = fixture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stops the clock so any step left queued cannot touch a later test's windows.
        _script.Stop()
    End Sub

    Private Sub ShowList()
        ' Opens the customer list; the call returns after the queued steps close it, and then the
        ' script's outcome is asserted.
        _fixture.GWGC.ShowClient(Nothing, _fixture.GGC.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
    End Sub

    Private Sub ShowSheet(ByVal code As String)
        ' Opens the sheet of the customer with that code, then asserts the script's outcome.
        _fixture.GWGC.ShowFormClient(_fixture.GGC.CompanyCode, True, True, True, True, True, New GBString(code))
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
    End Sub

    ''' <summary>
    ''' Types the text into the field, runs cmdFind and returns column 0 of the customer grid, the
    ''' customer codes.
    ''' </summary>
    Private Function Search(ByVal f As Form, ByVal field As String, ByVal text As String) As String()
        Script.Find(Of Control)(f, field).Text = text
        Script.Click(f, "cmdFind")
        Return Script.Rows(f, "TDBGrid1", 0)
    End Function

    <Fact>
    Public Sub Search_FindsByNameAndByCard()
        Dim byName(), byCard() As String
        _script.On("frmClientList", Sub(f)
                                        ' By the name Durand only Durand Paul, 010000002, is
                                        ' found.
                                        byName = Search(f, "GMaskName", "Durand")
                                        ' The name is cleared so that the card number alone drives
                                        ' the second search.
                                        Script.Find(Of Control)(f, "GMaskName").Text = ""
                                        ' 3-4002000333 is Martin Anna's second card, so the search
                                        ' by card gives 010000001.
                                        byCard = Search(f, "GMaskNum", "3-4002000333")
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        ShowList()
        Assert.Equal({"010000002"}, byName)
        Assert.Equal({"010000001"}, byCard)
    End Sub

    <Fact>
    Public Sub Search_ByLimit_TheLimitsCriteriaMakeTheQuery()
        Dim found() As String
        _script.On("frmClientList", Sub(f)
                                        ' DUR's single criterion, name equal to Durand, makes the
                                        ' query, giving Durand Paul only.
                                        CType(Script.Find(Of Control)(f, "GSelLimit"), GXSelector.GSelector).Code = "DUR"
                                        Script.Click(f, "cmdFind")
                                        found = Script.Rows(f, "TDBGrid1", 0)
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        ShowList()
        Assert.Equal({"010000002"}, found)
    End Sub

    <Fact>
    Public Sub Load_FillsTheSheetFromTheCustomer()
        Dim fields As String = Nothing
        _script.On("mdiClient", Sub(f)
                                    ' The code, name, surname, town, the multiple-card option and
                                    ' OK's enabled state, joined with |; Booleans join as True or
                                    ' False.
                                    fields = String.Join("|", Script.Find(Of Control)(f, "lblCodeValue").Text, Script.Find(Of Control)(f, "mskName").Text,
                                                         Script.Find(Of Control)(f, "mskSurname").Text, Script.Find(Of Control)(f, "mskTown").Text,
                                                         Script.Find(Of RadioButton)(f, "optMoreCard").Checked, Script.Find(Of Button)(f, "cmdOK").Enabled)
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000002")
        Assert.Equal("010000002|Durand|Paul|Tignes|True|True", fields)
    End Sub

    <Fact>
    Public Sub CmdOK_SavesAChange_AndRefusesACustomerWithoutAName()
        ' Starts True so that a step that never ran also fails the check.
        Dim okWithoutName As Boolean = True
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of Control)(f, "mskTown").Text = "Val d'Isere"
                                    ' NPAI is stored as 1 when the box is checked.
                                    Script.Find(Of CheckBox)(f, "chkNPAI").CheckState = CheckState.Checked
                                    Script.Click(f, "cmdOK")
                                End Sub)
        ShowSheet("010000001")
        Assert.Equal({"Val d'Isere|1"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Town || '|' || NPAI FROM Client WHERE Code='010000001'"))

        ' The second part uses the create mode, with only a surname typed.
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of Control)(f, "mskSurname").Text = "Nobody"
                                    okWithoutName = Script.Find(Of Button)(f, "cmdOK").Enabled
                                    Script.Click(f, "cmdOK")
                                    ' The click on the disabled OK does nothing, so cmdCancel is
                                    ' what closes the empty sheet.
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ' ShowClient with these trailing arguments opens the sheet in create mode, as
        ' NewCustomerTests does.
        _fixture.GWGC.ShowClient(Nothing, _fixture.GGC.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch, Nothing, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.False(okWithoutName)
        Assert.Empty(_fixture.Query(_fixture.GGC.DSN, "SELECT Code FROM Client WHERE SurName='Nobody'"))
    End Sub

    <Fact>
    Public Sub CmdCreate_MakesACard_AndCmdBlock_BlocksIt()
        ' The folder of the printer CardPrinter under the spool folder set in the fixture; the
        ' card number the test then expects, 3-4002000777, is written there before the sheet
        ' opens.
        Dim folder As String = Path.Combine(_fixture.Root, "Spool", "CardPrinter")
        Directory.CreateDirectory(folder)
        File.WriteAllText(Path.Combine(folder, "card.txt"), "3-4002000777")
        _script.On("mdiClient", Sub(f)
                                    ' The third tab holds the card buttons.
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 2
                                    Script.Click(f, "cmdCreate")
                                End Sub) _
               .On("frmBadgeUpdate", Sub(f)
                                         ' The new card's end date, one year ahead.
                                         Script.Find(Of Control)(f, "mskEndDate").Text = New GBDate(Today.AddYears(1)).DateFormatString
                                         Script.Click(f, "cmdOK")
                                     End Sub) _
               .On("mdiClient", Sub(f) Script.Click(f, "cmdBlock")) _
               .On("frmBadgeBlocked", Sub(f) Script.Click(f, "cmdOK")) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("mdiClient", Sub(f) Script.Click(f, "cmdCancel"))
        ShowSheet("010000002")
        ' The new card belongs to Durand Paul and is no longer valid (0).
        Assert.Equal({"010000002|0"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Client_Code || '|' || Valid FROM BadgeHisto WHERE NumBadge='3-4002000777'"))
        ' The access control's block list holds the serial without the chip number 3 and its dash.
        Assert.Equal({"4002000777"}, _fixture.Query("SD370", "SELECT SDSerialNumber FROM ACSkiBlockKeycard WHERE SDChid=3"))
    End Sub

    <Fact>
    Public Sub CmdUpdate_SavesACardEdit_AndKeepsItsCreationDate()
        Dim endDate As New GBDate(Today.AddYears(2))
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 2
                                    Script.Click(f, "cmdUpdate")
                                End Sub) _
               .On("frmBadgeUpdate", Sub(f)
                                         Script.Find(Of Control)(f, "mskEndDate").Text = endDate.DateFormatString
                                         Script.Click(f, "cmdOK")
                                     End Sub) _
               .On("mdiClient", Sub(f) Script.Click(f, "cmdCancel"))
        ' The customer is added after the steps are queued; the steps run only once ShowSheet
        ' opens a window, so this order is free.
        _fixture.AddClient("010000011", "Faure", "Marc", "3-4002001111")
        ' The card's creation date is put thirty days back so that an edit that rewrote it would
        ' show.
        _fixture.Execute(_fixture.GGC.DSN, "UPDATE BadgeHisto SET CreationDate=? WHERE NumBadge='3-4002001111'", Today.AddDays(-30))
        ShowSheet("010000011")
        ' Each comparison yields 1 when true: creation still before today, and end past one year
        ' ahead since the edit set two years; expected "1|1".
        Assert.Equal({"1|1"}, _fixture.Query(_fixture.GGC.DSN, "SELECT (CreationDate<?) || '|' || (EndValidityDate>?) FROM BadgeHisto WHERE NumBadge='3-4002001111'", Today, Today.AddYears(1)))
    End Sub

    <Fact>
    Public Sub CmdDelete_RemovesACard()
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 2
                                    Script.Click(f, "cmdDelete")
                                End Sub) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("mdiClient", Sub(f) Script.Click(f, "cmdCancel"))
        _fixture.AddClient("010000009", "Blanc", "Eve", "3-4002000999")
        ShowSheet("010000009")
        ' The confirmed deletion leaves Blanc Eve with no card row.
        Assert.Empty(_fixture.Query(_fixture.GGC.DSN, "SELECT NumBadge FROM BadgeHisto WHERE Client_Code='010000009'"))
    End Sub

    <Fact>
    Public Sub CmdList_FiltersTheSaleHistoryByCard()
        Dim all(), onCard() As String
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 3
                                    Script.Click(f, "cmdList")
                                    ' Column 9 of the sale history before filtering: the fixture's
                                    ' two sales.
                                    all = Script.Rows(f, "TDBGridSale", 9)
                                    Script.Find(Of Control)(f, "cboNumBadge").Text = "3-4002000111"
                                    Script.Click(f, "cmdList")
                                    ' With the card 3-4002000111 only the sale on that card is
                                    ' left, and its column 9 reads 1.
                                    onCard = Script.Rows(f, "TDBGridSale", 9)
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
        Assert.Equal(2, all.Length)
        Assert.Equal({"1"}, onCard)
    End Sub

    <Fact>
    Public Sub CmdConso_ShowsTheCardsConsumptionOverTwoDates()
        _script.On("mdiClient", Sub(f)
                                    ' The fifth tab holds the consumption between two dates.
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 4
                                    Script.Find(Of Control)(f, "cboNumCard").Text = "3-4002000111"
                                    ' Twenty days back to today takes in the DAY permission, last
                                    ' used ten days back, but not WEEK, last used forty days back.
                                    Script.Find(Of Control)(f, "mskDateDeb").Text = New GBDate(Today.AddDays(-20)).DateFormatString
                                    Script.Find(Of Control)(f, "mskDateEnd").Text = New GBDate(Today).DateFormatString
                                    Script.Click(f, "cmdConso")
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
        ' The consumption report is written as Consumption.htm under Root\PRINT and read back once
        ' the sheet is closed.
        Dim page As String = File.ReadAllText(Path.Combine(_fixture.Root, "PRINT", "Consumption.htm"))
        Assert.Contains("<td>DAY</td>", page)
        Assert.DoesNotContain("WEEK", page)
    End Sub

    <Fact>
    Public Sub OrderAndPaymentLists_ShowACustomersOrders()
        Dim orders(), payments() As String
        Dim status As String = Nothing
        Dim cashier As New GData.GCashier
        For Each list As String In {"frmOrderList", "frmPaymentOrderList"}
            ' Copied into a local declared inside the loop so that each step's lambda keeps its
            ' own list name.
            Dim name As String = list
            _script.On(name, Sub(f)
                                 Script.Find(Of Control)(f, "mskClientCode").Text = "010000001"
                                 Script.Click(f, "cmdList")
                                 ' In a single-line If every statement after Else belongs to the
                                 ' Else, so only the payment list runs cmdOpen; that opens
                                 ' mdiPaymentOrder, whose step is queued after the two list steps,
                                 ' and cmdClose runs once that sheet closes.
                                 If name = "frmOrderList" Then orders = Script.Rows(f, "TDBGrid1", 1) Else payments = Script.Rows(f, "TDBGrid1", 1) : Script.Click(f, "cmdOpen")
                                 Script.Click(f, "cmdClose")
                             End Sub)
        Next
        ' The payment order's sheet, its status from message list 7 (empty here: it reads as its place).
        _script.On("mdiPaymentOrder", Sub(f)
                                          status = Script.Find(Of Label)(f, "lblInternalStatus").Text
                                          f.Close()
                                      End Sub)
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, cashier, True, "", False)
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, cashier, True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"010000000001"}, orders)
        Assert.Equal({"010000000001"}, payments)
        Assert.Equal("7.1", status)
    End Sub

    ''' <summary>The cashier AA that company 1 was made with, allowed all its services.</summary>
    Private Function Cashier() As GData.GCashier
        Dim found As New GData.GCashier
        ' FindCashier fills found; a failure ends the test with GB.Error as its message.
        Assert.True(New GData.GDGlobal().GD.FindCashier(_fixture.GGC.CompanyCode, New GBString("AA"), found), GBGlobal.GB.Error.ToString())
        Return found
    End Function

    <Fact>
    Public Sub OrderList_CmdOpen_OpensTheOrderSheet_WhichSaves()
        ' cmdOpen leads from the order list to the order sheet mdiOrder, where the typed comment
        ' is saved by cmdOK.
        _script.On("frmOrderList", Sub(f) Script.Click(f, "cmdOpen")) _
               .On("mdiOrder", Sub(f)
                                   Script.Find(Of Control)(f, "mskComment").Text = "At the hotel"
                                   Script.Click(f, "cmdOK")
                               End Sub) _
               .On("frmOrderList", Sub(f) Script.Click(f, "cmdClose"))
        ' Unlike the search-mode tests, this one opens the list in ECMSale mode with the cashier
        ' AA.
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"At the hotel"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Comment FROM CurrentOrder WHERE Code='010000000001'"))
    End Sub

    <Fact>
    Public Sub OrderSheet_TicketsTab_HoldsListCleanWithTheirCaptionsAndTheGrid_WhichShowsTheLinesStartDate()
        Dim amiss As New List(Of String)
        Dim start As String = Nothing
        _script.On("frmOrderList", Sub(f) Script.Click(f, "cmdOpen")) _
               .On("mdiOrder", Sub(f)
                                   Dim tabs As TabControl = Script.Find(Of TabControl)(f, "SSTab1")
                                   ' The Tickets tab is the last one.
                                   tabs.SelectedIndex = tabs.TabCount - 1
                                   For Each name As String In {"cmdList", "cmdClean", "TList"}
                                       Dim c As Control = Script.Find(Of Control)(f, name)
                                       ' A control counts as amiss when its bounds fall outside
                                       ' the selected tab's client area or, for a button, when no
                                       ' caption is drawn; the grid is checked for placement only.
                                       If Not tabs.SelectedTab.ClientRectangle.Contains(c.Bounds) OrElse (TypeOf c Is Button AndAlso ShowsNoCaption(c)) Then amiss.Add(name)
                                   Next
                                   ' Column 2 of the first line, formatted as shown; the fixture's
                                   ' order line starts today, so it must equal today's short date
                                   ' in fr-FR.
                                   start = CStr(Script.Find(Of DataGridView)(f, "TList").Rows(0).Cells(2).FormattedValue)
                                   Script.Click(f, "cmdCancel")
                               End Sub) _
               .On("frmOrderList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Empty(amiss)
        Assert.Equal(Today.ToString("d"), start)
    End Sub

    <Fact>
    Public Sub OrderSheet_AfterThePaymentList_CmdModifySavesTheOrder()
        ' The payment list closed by its window's box, then the order changed and modified.
        _script.On("frmOrderList", Sub(f) Script.Click(f, "cmdOpen")) _
               .On("mdiOrder", Sub(f)
                                   ' cmdPayment on the last tab opens the payment order list,
                                   ' which the next step closes by Close, as from the window's
                                   ' box.
                                   Dim tabs As TabControl = Script.Find(Of TabControl)(f, "SSTab1")
                                   tabs.SelectedIndex = tabs.TabCount - 1
                                   Script.Click(f, "cmdPayment")
                               End Sub) _
               .On("frmPaymentOrderList", Sub(f) f.Close()) _
               .On("mdiOrder", Sub(f)
                                   Script.Find(Of Control)(f, "mskComment").Text = "Paid at the desk"
                                   Script.Click(f, "cmdModify")
                               End Sub)
        Try
            _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
        Finally
            ' The order that Modify hands to the host for its sale, which the next order list would open.
            _fixture.GWGC.WorderCode = ""
        End Try
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"010000000001"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Code FROM CurrentOrder WHERE Comment='Paid at the desk'"))
    End Sub

    <Fact>
    Public Sub OrderSheet_WithItsTicketsFiltered_SavesTheTotalOfAllItsLines()
        ' An order of two lines, 40 from today and 60 from tomorrow; the Tickets tab lists today's.
        _fixture.AddClient("010000039", "Garcia", "Ana")
        Dim order As New DallaBex.GOrder
        ' A separate customer and order, so the totals are not mixed with Martin Anna's.
        order.CompanyCode.Value = "1" : order.Code.Value = "010000000039" : order.Client_Code.Value = "010000039" : order.OrderDate.Value = Today
        Assert.True(order.AddNew(True), GBGlobal.GB.Error.ToString())
        ' Each pair is amount and day offset: 40 starting today and 60 starting tomorrow.
        For Each l As Integer() In {New Integer() {40, 0}, New Integer() {60, 1}}
            Dim line As New DallaBex.GSOOrder
            line.CompanyCode.Value = "1" : line.InternalRef = GBGlobal.GB.InternalRef() : line.OrderCompanyCode.Value = "1" : line.Order_Code.Value = order.Code.Value
            line.ClientCompanyCode.Value = "1" : line.Client_Code.Value = "010000039" : line.Quantity = 1 : line.Amount.Value = l(0) : line.StartValidityDate.Value = Today.AddDays(l(1))
            Assert.True(line.AddNew(True), GBGlobal.GB.Error.ToString())
        Next
        Dim listed As Integer
        _script.On("frmOrderList", Sub(f)
                                       Script.Find(Of Control)(f, "mskClientCode").Text = "010000039"
                                       Script.Click(f, "cmdList")
                                       Script.Click(f, "cmdOpen")
                                   End Sub) _
               .On("mdiOrder", Sub(f)
                                   Dim tabs As TabControl = Script.Find(Of TabControl)(f, "SSTab1")
                                   tabs.SelectedIndex = tabs.TabCount - 1
                                   ' Today's date with criterion 4 lists only the line that starts
                                   ' today.
                                   Script.Find(Of Control)(f, "mskStartDate").Text = New GBDate(Today).DateFormatString
                                   ' BoundText is reached late-bound through CObj, since the
                                   ' control is found as a plain Control.
                                   CObj(Script.Find(Of Control)(f, "GEcboStartCrit")).BoundText = "4"
                                   Script.Click(f, "cmdList")
                                   ' VisibleRows of the filtered grid, expected 1.
                                   listed = Script.Find(Of C1TrueDBGrid)(f, "TList").VisibleRows
                                   Script.Find(Of Control)(f, "mskComment").Text = "Two days"
                                   Script.Click(f, "cmdOK")
                               End Sub) _
               .On("frmOrderList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal(1, listed)
        ' The total counts both lines, 40 + 60 = 100, though the grid showed only one; CAST drops
        ' the decimals so the row reads "Two days|100".
        Assert.Equal({"Two days|100"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Comment || '|' || CAST(TotalAmount AS INTEGER) FROM CurrentOrder WHERE Code='010000000039'"))
    End Sub

    <Fact>
    Public Sub OrderList_CmdPrint_WithNoRowSelected_OffersItsReports()
        Dim offered As Boolean
        _script.On("frmOrderList", Sub(f)
                                       ' No row is selected before cmdPrint.
                                       Script.Find(Of C1TrueDBGrid)(f, "TDBGrid1").ClearSelection()
                                       Script.Click(f, "cmdPrint")
                                   End Sub) _
               .On("Form", Sub(f)
                               ' The window met here matches by its type name Form; reaching it is
                               ' what the test asserts, and Cancel closes it.
                               offered = True
                               f.DialogResult = DialogResult.Cancel
                           End Sub) _
               .On("frmOrderList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.True(offered)
    End Sub

    <Fact>
    Public Sub FamilyList_CmdNew_OpensTheFamilySheet_WhichSavesTheFamilyAndItsHead_TypedOrPickedInTheList()
        _fixture.AddClient("010000006", "Morel", "Jean")
        _fixture.AddClient("010000004", "Garnier", "Luc")
        ' Morel's code typed in frmMember; Garnier picked in the customer list that its search opens (mode ECMFamily).
        For Each name As String In {"Morel", "Garnier"}
            ' Copied per pass so the lambdas see this pass's name.
            Dim family As String = name
            _script.On("frmFamilyList", Sub(f) Script.Click(f, "cmdNew")) _
                   .On("mdiFamily", Sub(f)
                                        Script.Find(Of Control)(f, "mskLabel").Text = family
                                        Script.Click(f, "cmdAdd")
                                    End Sub)
            ' For Garnier two steps go in before the shared frmMember step: the first frmMember
            ' asks for the customer list, and the list's pick brings frmMember back with Garnier's
            ' code.
            If family = "Garnier" Then
                _script.On("frmMember", Sub(f) Script.Click(f, "cmdClient")) _
                       .On("frmClientList", Sub(f)
                                                Search(f, "GMaskName", family)
                                                Script.Click(f, "cmdOpen")
                                            End Sub)
            End If
            _script.On("frmMember", Sub(f)
                                        ' The box left, as a person leaves it: the code of 9 characters stays.
                                        If family = "Morel" Then Script.Find(Of Control)(f, "txtClientCode").Text = "010000006"
                                        ' Selecting the check box first moves the focus off the
                                        ' code box, so its leave handling runs before the box is
                                        ' checked.
                                        Script.Find(Of CheckBox)(f, "chkFamilyChef").Select()
                                        Script.Find(Of CheckBox)(f, "chkFamilyChef").Checked = True
                                        Script.Click(f, "cmdOK")
                                    End Sub) _
                   .On("mdiFamily", Sub(f) Script.Click(f, "cmdOK")) _
                   .On("frmFamilyList", Sub(f) Script.Click(f, "cmdClose"))
            ' Each pass opens the family list once and asserts that all its steps ran.
            _fixture.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, Cashier(), True)
            Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Next
        ' Ordered by label: Garnier before Morel, each with its member marked as head (1).
        Assert.Equal({"Garnier|1", "Morel|1"}, _fixture.Query(_fixture.GGC.DSN, "SELECT F.Label || '|' || M.FamilyChef FROM Family F, Member M WHERE M.Family_Code = F.Code AND M.Client_Code IN ('010000004', '010000006') ORDER BY F.Label"))
    End Sub

    <Fact>
    Public Sub FamilySheet_ASaveThatFails_ShowsItsErrorAndStaysOpen()
        ' The family Roche, Luc Roche its head; the database refuses the family's update.
        _fixture.AddClient("010000021", "Roche", "Luc")
        ' Type * stands for no family type.
        _fixture.AddFamily("F21", "Roche", "*", "010000021")
        _script.On("frmFamilyList", Sub(f)
                                        Script.Find(Of Control)(f, "mskFamilyCode").Text = "F21"
                                        Script.Click(f, "cmdList")
                                        Script.Click(f, "cmdOpen")
                                    End Sub) _
               .On("mdiFamily", Sub(f)
                                    Script.Find(Of Control)(f, "mskLabel").Text = "Roche-Blanc"
                                    Script.Find(Of CheckBox)(f, "chkMailing").Checked = True
                                    Script.Click(f, "cmdOK")
                                End Sub) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.OK) _
               .On("mdiFamily", Sub(f) Script.Click(f, "cmdCancel")) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("frmFamilyList", Sub(f) Script.Click(f, "cmdClose"))
        ' The SQLite trigger aborts every update of Family, so the sheet's save fails after
        ' AddFamily has already inserted the family.
        _fixture.Execute(_fixture.GGC.DSN, "CREATE TRIGGER FamilyRefused BEFORE UPDATE ON Family BEGIN SELECT RAISE(ABORT, 'refused'); END")
        Try
            _fixture.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, Cashier(), True)
        Finally
            ' Dropped whatever the outcome, so later tests can update families again.
            _fixture.Execute(_fixture.GGC.DSN, "DROP TRIGGER FamilyRefused")
        End Try
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        ' The label is still Roche: the failed save changed nothing.
        Assert.Equal({"Roche"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Label FROM Family WHERE Code='F21'"))
    End Sub

    <Fact>
    Public Sub FamilyList_ListsTheFamiliesOfTheTypeChosen()
        ' The family types are the list FTYPE of company 1, its item ski as tmpInfoLabel holds it.
        _fixture.AddClient("010000015", "Perrin", "Zoe")
        _fixture.AddFamily("F15", "Perrin", "ski", "010000015")
        ' The list item ski with label Ski club for company 1, where the family types are read.
        _fixture.Execute(_fixture.GGC.DSN, "INSERT INTO tmpInfoLabel (InfoType, CompanyCode, InfoList_Code, Code, Label) VALUES (@p0, '1', 'FTYPE', 'ski', 'Ski club')", CInt(DallaBex.GDeclaration.EInfoLabelType.EILTList))
        Dim listed() As String = Nothing
        _script.On("frmFamilyList", Sub(f)
                                        ' The type is chosen by its bound code ski.
                                        Script.Find(Of GXCombo.GCombo)(f, "GcboType").BoundText = "ski"
                                        Script.Click(f, "cmdList")
                                        listed = Script.Rows(f, "TDBGrid1", 0)
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        ' The current family-type settings are kept before being pointed at FTYPE of company 1,
        ' and put back in the Finally block.
        Dim types As GBString = _fixture.GGC.CConfig.FamilyTypeList, company As GBString = _fixture.GGC.CConfig.FamilyType_CompanyCode
        Dim before() As String = {types.Value, company.Value}
        types.Value = "FTYPE" : company.Value = "1"
        Try
            _fixture.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, Cashier(), True)
        Finally
            types.Value = before(0) : company.Value = before(1)
        End Try
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"F15"}, listed)
    End Sub

    <Fact>
    Public Sub FamilyList_CmdDelete_DeletesTheFamiliesSelected()
        ' Three families, the first two selected; the list reloads after each deletion.
        For Each family As String() In {New String() {"F35", "010000035", "Blanc"}, New String() {"F36", "010000036", "Brun"}, New String() {"F37", "010000037", "Bauer"}}
            ' Three customers named Blanc, Brun and Bauer, surname Eva, each the head of the
            ' family F35, F36 or F37.
            _fixture.AddClient(family(1), family(2), "Eva")
            _fixture.AddFamily(family(0), family(2), "*", family(1))
        Next
        _script.On("frmFamilyList", Sub(f)
                                        ' The code pattern F3* lists the three families.
                                        Script.Find(Of Control)(f, "mskFamilyCode").Text = "F3*"
                                        Script.Click(f, "cmdList")
                                        Dim grid As C1TrueDBGrid = Script.Find(Of C1TrueDBGrid)(f, "TDBGrid1")
                                        grid.ClearSelection()
                                        ' The selection is cleared, then the first two rows are
                                        ' selected.
                                        grid.Rows(0).Selected = True : grid.Rows(1).Selected = True
                                        Script.Click(f, "cmdDelete")
                                    End Sub)
        ' One round per selected family: a Form listing its members, answered OK, then a
        ' confirmation box, answered Yes.
        For i As Integer = 1 To 2
            ' The members that the deletion lists, then its confirmation.
            _script.On("Form", Sub(f) f.DialogResult = DialogResult.OK) _
                   .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes)
        Next
        _script.On("frmFamilyList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, Cashier(), True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        ' Only F37, the unselected family, is left.
        Assert.Equal({"F37"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Code FROM Family WHERE Code LIKE 'F3%'"))
    End Sub

    <Fact>
    Public Sub FamilySheet_CancelOfAnEmptyFamily_GivesBackTheFamilyCounterOnlyForTheNewFamily()
        ' The older family F38, its head deleted and the sheet cancelled; then a new family cancelled.
        _fixture.AddClient("010000038", "Faure", "Ines")
        _fixture.AddFamily("F38", "Faure", "*", "010000038")
        ' The counter before either cancel; both readings must still equal it.
        Dim last As Integer = _fixture.GGC.LastFamilyCode
        Dim counters As New List(Of Integer)
        _script.On("frmFamilyList", Sub(f)
                                        Script.Find(Of Control)(f, "mskFamilyCode").Text = "F38"
                                        Script.Click(f, "cmdList")
                                        Script.Click(f, "cmdOpen")
                                    End Sub) _
               .On("mdiFamily", Sub(f)
                                    ' The head, the family's only member, is selected and deleted
                                    ' after a Yes.
                                    Script.Find(Of C1TrueDBGrid)(f, "TDBGrid1").Rows(0).Selected = True
                                    Script.Click(f, "cmdDelete")
                                End Sub) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("mdiFamily", Sub(f) Script.Click(f, "cmdCancel")) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("frmFamilyList", Sub(f)
                                        ' Read after the older family's sheet is cancelled, before
                                        ' a new one is started.
                                        counters.Add(_fixture.GGC.LastFamilyCode)
                                        Script.Click(f, "cmdNew")
                                    End Sub) _
               .On("mdiFamily", Sub(f) Script.Click(f, "cmdCancel")) _
               .On("frmFamilyList", Sub(f)
                                        counters.Add(_fixture.GGC.LastFamilyCode)
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        _fixture.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, Cashier(), True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({last, last}, counters)
    End Sub

    <Fact>
    Public Sub PaymentOrderList_CmdNew_MakesAnOrder_ForATypedCode_AndForACustomerPickedInTheList()
        ' Roux Lea, the customer picked by name in the second pass.
        _fixture.AddClient("010000007", "Roux", "Lea")
        ' Each pair is the customer code typed in the list and the amount: 55 for Durand Paul
        ' typed, 70 for a customer picked by name when the code is empty.
        For Each pick As String() In {New String() {"010000002", "55"}, New String() {"", "70"}}
            Dim code As String = pick(0), amount As String = pick(1)
            _script.On("frmPaymentOrderList", Sub(f)
                                                  Script.Find(Of Control)(f, "mskClientCode").Text = code
                                                  Script.Click(f, "cmdNew")
                                              End Sub)
            ' With no code typed, cmdNew opens the customer list; searching Roux and opening the
            ' result picks Roux Lea.
            If code = "" Then _script.On("frmClientList", Sub(f)
                                                              Search(f, "GMaskName", "Roux")
                                                              Script.Click(f, "cmdOpen")
                                                          End Sub)
            _script.On("mdiPaymentOrder", Sub(f)
                                              ' The first payment type in the list.
                                              CType(Script.Find(Of Control)(f, "GcboPayType"), GXComboBox.GComboBox).SelectedIndex = 0
                                              Script.Find(Of Control)(f, "mskAmount").Text = amount
                                              Script.Click(f, "cmdOK")
                                          End Sub)
        Next
        _script.On("frmPaymentOrderList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMModification, _fixture.GGC.CompanyCode, New GBString, Cashier(), True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        ' Ordered by customer code: 010000002 with 55, then 010000007 with 70.
        Assert.Equal({"010000002|55", "010000007|70"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Client_Code || '|' || CAST(Amount AS INTEGER) FROM CurrentPaymentOrder WHERE Amount IN (55, 70) ORDER BY Client_Code"))
    End Sub

    <Fact>
    Public Sub OrderAndPaymentLists_CmdNew_WithTheCustomerListClosedUnpicked_OpenNoOrder()
        ' Durand Paul was the customer of an earlier job; the customer list is closed from its window's box.
        For Each list As String In {"frmOrderList", "frmPaymentOrderList"}
            _script.On(list, Sub(f) Script.Click(f, "cmdNew")) _
                   .On("frmClientList", Sub(f) f.Close()) _
                   .On(list, Sub(f) Script.Click(f, "cmdClose"))
        Next
        ' Puts Durand Paul as GGC.Client before each list, as a job would leave him; the test
        ' passes only if each list closes with its queued steps, with no order sheet opened in
        ' between.
        Dim loadDurand As Action = Sub()
                                       _fixture.GGC.Client = New DallaBex.GClient
                                       Assert.True(_fixture.GGC.FindClient(_fixture.GGC.CompanyCode, New GBString("010000002"), _fixture.GGC.Client))
                                   End Sub
        Try
            loadDurand()
            _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSale, _fixture.GGC.CompanyCode, New GBString, Cashier(), True, "", False)
            loadDurand()
            _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMModification, _fixture.GGC.CompanyCode, New GBString, Cashier(), True)
        Finally
            ' Cleared so later tests start with no current customer.
            _fixture.GGC.Client = Nothing
        End Try
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
    End Sub

    <Fact>
    Public Sub Sheet_ShowsWhole_AndCmdCaptureOpensThePhotoWindow()
        Dim outside As New List(Of String)
        Dim photo As String = Nothing
        _script.On("mdiClient", Sub(f)
                                    ' Each button within the client area of its tab page.
                                    For Each name As String In {"cmdCapture", "cmdList", "cmdClean", "cmdConso"}
                                        Dim c As Control = Script.Find(Of Control)(f, name)
                                        ' Bounds are relative to the parent; adding each parent's
                                        ' location up to the TabPage puts them in the tab page's
                                        ' coordinates.
                                        Dim r As Drawing.Rectangle = c.Bounds
                                        Dim p As Control = c.Parent
                                        Do Until TypeOf p Is TabPage
                                            r.Offset(p.Location)
                                            p = p.Parent
                                        Loop
                                        If Not p.ClientRectangle.Contains(r) Then outside.Add(name)
                                    Next
                                    Script.Click(f, "cmdCapture")
                                End Sub) _
               .On("Form", Sub(f)
                               ' The photo window matches as a plain Form; its caption shows that
                               ' it opened.
                               photo = f.Text
                               f.Close()
                           End Sub) _
               .On("mdiClient", Sub(f) Script.Click(f, "cmdCancel"))
        ShowSheet("010000001")
        Assert.Empty(outside)
        Assert.NotNull(photo)
    End Sub

    <Fact>
    Public Sub CmdBlock_OnABlockedCard_UnblocksItInTheAccessControlToo()
        _fixture.AddClient("010000008", "Lenoir", "Leo", "3-4002000888")
        ' The card is marked invalid and a block row for it is put in the access control, starting
        ' a day back and running a year.
        _fixture.Execute(_fixture.GGC.DSN, "UPDATE BadgeHisto SET Valid = 0 WHERE NumBadge = @p0", "3-4002000888")
        _fixture.Execute("SD370", "INSERT INTO ACSkiBlockKeycard (SDChid, SDSerialNumber, StartDate, EndDate, Reason) VALUES (3, @p0, @p1, @p2, 'Lost')", "4002000888", Today.AddDays(-1), Today.AddYears(1))
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 2
                                    ' cmdBlock on a blocked card unblocks it: Valid back to 1 and
                                    ' the block row removed.
                                    Script.Click(f, "cmdBlock")
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000008")
        Assert.Equal({"010000008|1"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Client_Code || '|' || Valid FROM BadgeHisto WHERE NumBadge='3-4002000888'"))
        Assert.Empty(_fixture.Query("SD370", "SELECT SDSerialNumber FROM ACSkiBlockKeycard WHERE SDSerialNumber='4002000888'"))
    End Sub

    <Fact>
    Public Sub ShowCreateMultiCards_OffersTheCardSystemsTypes_AndAsksForSeveralCards()
        ' The company's miles contract M1: its price group WINTER, whose ticket group W holds the
        ' day pass DAY of the cash desk model 01.
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        ' The price group WINTER, of the described kind and priced by the calendar STAND, whose
        ' ticket group TARIF/W is linked to DAY below.
        Dim winter As New GData.GPriceGroup With {.PGType = GData.GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GData.GDeclaration.ECalendarType.ECATPrice}
        winter.CompanyCode.Value = "1" : winter.Code.Value = "WINTER" : winter.Label.Value = "Winter" : winter.Sale.Value = True
        winter.Calendar_CompanyCode.Value = "1" : winter.Calendar_Code.Value = "STAND"
        winter.Group_CompanyCode.Value = "1" : winter.Group_Type.Value = "TARIF" : winter.Group_Code.Value = "W"
        Assert.True(winter.AddNew(True), GBGlobal.GB.Error.ToString())
        _fixture.Execute(gd.DSN, "INSERT INTO GroupTicket (CompanyCode, Group_CompanyCode, Group_Type, Group_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit) VALUES ('1', '1', 'TARIF', 'W', '1', 'DAY', 1)")
        _fixture.Execute(gd.DSN, "INSERT INTO TmpCDMTicket (CashDeskModel_CompanyCode, CashDeskModel_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, Ticket_MaxUnit, Ticket_Label, Ticket_Usage) VALUES ('1', '01', '1', 'DAY', 1, 1, 'Day pass', 1)")
        ' The management model M1, card type 1, on the price group WINTER; it is the contract the
        ' chosen type must give.
        _fixture.Execute("GCard", "INSERT INTO ManagementModel (CompanyCode, Code, Label, CardType, PriceGroupCode) VALUES ('1', 'M1', 'Miles contract', 1, 'WINTER')")
        Dim lists As String = Nothing
        _script.On("frmBadgeUpdateMulti", Sub(f)
                                              Dim types As ComboBox = Script.Find(Of ComboBox)(f, "cboCardType")
                                              ' The card system's text, a colon and the texts of
                                              ' all card types joined by commas; the first type's
                                              ' text is empty, so the types start with ":,".
                                              lists = Script.Find(Of ComboBox)(f, "cboCardSystem").Text & ":" & String.Join(",", types.Items.Cast(Of Object).Select(Function(i) types.GetItemText(i)))
                                              ' Index 1 is the second type, Miles, which leads to
                                              ' M1.
                                              types.SelectedIndex = 1
                                              Script.Find(Of GXCombo.GCombo)(f, "GcmbTicket").SelectedIndex = 0
                                              Script.Find(Of Control)(f, "mskClientName").Text = "Ski club"
                                              ' Three cards asked for.
                                              Script.Find(Of Control)(f, "GTicketQuantity").Text = "3"
                                              Script.Find(Of Control)(f, "mskEndDate").Text = New GBDate(Today.AddYears(1)).DateFormatString
                                              Script.Click(f, "cmdOK")
                                          End Sub)
        Dim model As New GData.GCashDeskModel
        model.CompanyCode.Value = "1" : model.Code.Value = "01"
        Dim inList As New Collection, outList As Collection = Nothing
        ' The input collection is read by keys: the company code, a warning quantity of 10 and the
        ' cash desk model 01.
        inList.Add(_fixture.GGC.CompanyCode, "CompanyCode") : inList.Add(10, "WarningQuantity") : inList.Add(model, "CashDeskModel")
        _fixture.GWGC.ShowCreateMultiCards(inList, outList)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal("IntegraTM:,Miles,Link", lists)
        ' The outputs are read by key: the action run, the quantity asked and the BadgeHisto's
        ' contract, giving "cmdOK_Click 3 M1".
        Assert.Equal("cmdOK_Click 3 M1", outList("Action").Value & " " & outList("TicketQuantity").Value & " " & outList("BadgeHisto").ContractCode.Value)
    End Sub
End Class
