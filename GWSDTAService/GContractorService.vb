''' <summary>
''' What both back ends do alike, over the suite's libraries, for the session's company: the catalog
''' from GData (tickets, price groups and the prices of their period types), the contractor from the
''' session, orders booked into DallaBex (an order with one sale line a booked item, sold under the
''' web user's cash desk and contract) and into the DTA database (GDta's [Order]), cancellations of
''' booked lines, consumption, and permission blocking through the HS2 handshake (013) on the [HS2]
''' settings of GSDControl.ini. The back end does the data carriers and permissions of its access
''' control. A step that the libraries refuse fails the call with their error.
''' </summary>
Public MustInherit Class GContractorService
    Implements IContractorService

    ''' <summary>
    ''' The GSession cast from the constructor. Every method reads the company code, SOAP header,
    ''' web login and partner from it, so the session must already be opened with a header.
    ''' </summary>
    Protected ReadOnly Session As GSession

    Protected Sub New(ByVal Session As ISession)
        ' DirectCast throws InvalidCastException at construction when the ISession is not a
        ' GSession, so each back end must be given a GSession.
        Me.Session = DirectCast(Session, GSession)
    End Sub

    Protected Shared ReadOnly Property GD() As GData.GGData
        Get
            ' Each read constructs a new GDGlobal and returns its GD, so a method that uses GD
            ' several times makes that many reads.
            Return New GData.GDGlobal().GD
        End Get
    End Property

    ''' <summary>The suite's last error, as the exception that fails the call.</summary>
    Protected Shared Function Failure(ByVal What As String) As Exception
        ' The message is What, a colon and the suite's current error text, for example
        ' Failure("Catalog") gives "Catalog: " followed by that text. It should be called straight
        ' after the refused step so the text belongs to that step.
        Return New InvalidOperationException(What & ": " & GBGlobal.GB.Error.ToString())
    End Function

    Private Shared Function Text(ByVal Value As String) As LocalizedText()
        ' Wraps one string in a one-element LocalizedText array with no language set. It is used
        ' for every name in the catalog.
        Return {New LocalizedText With {.Text = Value}}
    End Function

    Public Function GetProductCatalog() As Catalog Implements IContractorService.GetProductCatalog
        Dim tickets As New List(Of GData.GTicket)
        Dim groups As New List(Of GData.GPriceGroup)
        ' Either lookup failing fails the whole catalog, so no partial catalog is returned. OrElse
        ' means the price groups are not read when the tickets could not be.
        If Not GD.FindAllTickets(Session.CompanyCode, tickets) OrElse Not GD.FindAllPriceGroup(Session.CompanyCode, groups) Then Throw Failure("Catalog")
        Dim products As New List(Of Product)
        For Each ticket As GData.GTicket In tickets
            ' Each product's Id is the ticket code, the same key the price list items and
            ' FindTicket use.
            products.Add(New TicketProduct With {.Id = ticket.Code.Value, .Name = Text(ticket.Label.Value)})
        Next
        ' Keyed by period type code, so a period type reached through several price groups'
        ' calendars appears once in TimePeriods. The last group to write it sets its name.
        Dim periods As New Dictionary(Of String, TimePeriod)
        Dim lists As New List(Of PriceList)
        For Each group As GData.GPriceGroup In groups
            Dim periodTypes As New List(Of GData.GPeriodType)
            Dim periodType As New GData.GPeriodType
            ' Walks the group's calendar with a first/next cursor until a find returns False. An
            ' empty calendar leaves periodTypes empty and the group gets an empty price list.
            Dim found As Boolean = GD.FindFirstPeriodType(group.Calendar_CompanyCode, group.Calendar_Type, group.Calendar_Code, periodType)
            Do While found
                periodTypes.Add(periodType)
                ' A fresh GPeriodType is handed to every FindNext, so an entry already in the list
                ' is not the object the next call fills.
                periodType = New GData.GPeriodType
                found = GD.FindNextPeriodType(periodType)
            Loop
            Dim items As New List(Of PriceListItem)
            For Each periodType In periodTypes
                periods(periodType.Code.Value) = New TimeRange With {.Id = periodType.Code.Value, .Name = Text(periodType.Label.Value)}
                For Each ticket As GData.GTicket In tickets
                    Dim price As New GData.GPrice
                    ' Every ticket and period type pair of the group is looked up in the main
                    ' currency at the ticket's MinUnit. A pair without a price is left out instead
                    ' of failing, so 3 tickets and 2 period types give at most 6 items.
                    If GD.FindPrice(group.CompanyCode, group.Code, ticket.CompanyCode, ticket.Code, ticket.MinUnit, group.Calendar_CompanyCode, group.Calendar_Code, group.Calendar_Type, periodType.Code, GD.MainCurrency.CompanyCode, GD.MainCurrency.Code, price) Then
                        items.Add(New PriceListItem With {.AdditionalProductItemOfId = ticket.Code.Value, .TimePeriodId = periodType.Code.Value, .UnitPrice = New Money With {.Amount = CDec(price.Price.Value)}})
                    End If
                Next
            Next
            ' A price group is listed even when none of its pairs had a price; its PriceListItem
            ' is then an empty array.
            lists.Add(New PriceList With {.Id = group.Code.Value, .Name = Text(group.Label.Value), .PriceListItem = items.ToArray()})
        Next
        ' The catalog id is the company code. The products are shared by all price lists and
        ' linked to them only through the ticket code.
        Return New Catalog With {.CatalogId = Session.CompanyCode.Value, .Products = products.ToArray(), .PriceLists = lists.ToArray(), .TimePeriods = New List(Of TimePeriod)(periods.Values).ToArray()}
    End Function

    Public Function GetContractorData() As Contractor Implements IContractorService.GetContractorData
        ' Built only from the session opened at login, with no database read. It needs a header,
        ' since Session.Header is read directly.
        Return New Contractor With {.ContractorId = Session.Header.ContractorId, .CashDeskCode = Session.Partner.CashDeskCode.Value, .ContractCode = Session.WebLogin.DefaultContractCode.Value}
    End Function

    Public Function BookOrders(ByVal OrderInformations() As OrderInformation) As OrderConfirmation() Implements IContractorService.BookOrders
        Dim confirmations As New List(Of OrderConfirmation)
        ' A Nothing array books nothing and returns an empty array. A Failure thrown by Book ends
        ' the whole call, and nothing here undoes the orders booked before it.
        For Each information As OrderInformation In If(OrderInformations, {})
            confirmations.Add(Book(information))
        Next
        Return confirmations.ToArray()
    End Function

    ''' <summary>
    ''' Books the order's lines at the price of their price list (price group) on their first day;
    ''' a line whose product or price is unknown gets its error and the others are booked. The
    ''' confirmation number is the DallaBex order's code, each line's reservation number that code
    ''' and the line's number.
    ''' </summary>
    Private Function Book(ByVal Information As OrderInformation) As OrderConfirmation
        ' The counter is incremented before use. The order code is the cash desk number followed
        ' by the counter padded to six digits: desk "12" with counter 345 gives "12000345".
        Dim ggc As DallaBex.GDallaBex = New DallaBex.GGCGlobal().GGC
        ggc.LastOrderCode += 1
        Dim login As DallaBex.GWebLogin = Session.WebLogin
        Dim contract As New GDta.GContract
        ' The default contract supplies the cash desk model written on the order and on every
        ' line.
        contract.Find(Session.CompanyCode, login.DefaultContractCode)
        Dim order As New DallaBex.GOrder
        order.CompanyCode.Value = Session.CompanyCode.Value
        order.Code.Value = login.CashDeskNumber.Value & ggc.LastOrderCode.ToString("000000")
        ' The external reference equals the code. It is returned as the confirmation number and is
        ' the base of every line's reservation number.
        order.ExternalRef.Value = order.Code.Value
        order.OrderDate.Value = Now
        order.ExpectedSaleDate.Value = Today
        order.SaleCashDeskModel.Value = contract.CashDeskModelCode.Value
        ' The order is added before its lines so they can carry its code. Its total is written
        ' only after the loop.
        If Not order.AddNew(True) Then Throw Failure("Order")

        ' Holds failed as well as booked lines, so a line's number in its reservation is its
        ' position among all items: the third item gets "-3" even when the second failed.
        Dim confirmations As New List(Of AbstractOrderItemConfirmation)
        Dim total As Double
        For Each item As OrderItem In If(Information.OrderItems, {})
            ' Each item starts as a success and is replaced by an error below if its ticket or
            ' price is missing.
            Dim confirmation As New OrderItemConfirmation With {.OrderItemID = item.Id, .OrderError = New OrderError With {.SuccessfulFlag = True}}
            Dim ticket As GData.GTicket = FindTicket(item.ProductId)
            Dim group As New GData.GPriceGroup
            Dim price As New GBDouble
            Dim ticketItem As TicketOrderItem = TryCast(item, TicketOrderItem)
            ' Only a TicketOrderItem with ValidFromSpecified chooses its day; any other item uses
            ' today. That day prices the line and is both its validity start and end.
            Dim day As Date = If(ticketItem IsNot Nothing AndAlso ticketItem.ValidFromSpecified, ticketItem.ValidFrom.Date, Today)
            If ticket Is Nothing Then
                confirmation.OrderError = New OrderError With {.ErrorCode = 1, .ErrorMessage = "Unknown product " & item.ProductId}
            ElseIf Not (GD.FindPriceGroup(Session.CompanyCode, New GBString(If(item.PriceListId, "")), group) AndAlso group.FindPriceWithDate(ticket, ticket.MinUnit, GD.MainCurrency.Code, New GBDate(day), price, True)) Then
                confirmation.OrderError = New OrderError With {.ErrorCode = 2, .ErrorMessage = "No price for " & item.ProductId & " in price list " & item.PriceListId}
            Else
                Dim sale As New DallaBex.GSOOrder
                sale.CompanyCode.Value = order.CompanyCode.Value
                sale.InternalRef = GBGlobal.GB.InternalRef()
                sale.OrderCompanyCode.Value = order.CompanyCode.Value
                sale.Order_Code.Value = order.Code.Value
                ' The reservation number, for example order "12000345" and second item
                ' "12000345-2". Cancel finds the line by this value.
                sale.ExternalRef.Value = order.Code.Value & "-" & (confirmations.Count + 1)
                sale.TicketCompanyCode.Value = ticket.CompanyCode.Value
                sale.TicketCode.Value = ticket.Code.Value
                sale.TicketMinUnit = ticket.MinUnit
                sale.TicketLabel.Value = ticket.Label.Value
                sale.PriceGroupCode.Value = group.Code.Value
                ' A quantity of 0 or less is booked as 1. CShort throws OverflowException above
                ' 32767.
                sale.Quantity = CShort(Math.Max(item.Quantity, 1))
                sale.TicketPrice.Value = price.Value
                ' Line amount is unit price times quantity: 25.5 × 3 gives 76.5.
                sale.Amount.Value = price.Value * sale.Quantity
                sale.StartValidityDate.Value = day
                sale.EndValidityDate.Value = day
                sale.InsertDate.Value = Now
                sale.CashDeskCode.Value = login.CashDeskNumber.Value
                sale.CashDeskModelCode.Value = contract.CashDeskModelCode.Value
                sale.UserCode.Value = login.User.Value
                ' A refused line fails the whole call through Failure instead of becoming a line
                ' error like codes 1 and 2.
                If Not sale.AddNew(True) Then Throw Failure("Order line")
                ' Only booked lines add to the total; lines with errors add nothing.
                total += sale.Amount.Value
                confirmation.ReservationNumber = sale.ExternalRef.Value
            End If
            confirmations.Add(confirmation)
        Next
        order.TotalAmount.Value = total
        ' Writes the total collected from the booked lines onto the order added before the loop.
        If Not order.Update(True) Then Throw Failure("Order")

        ' The DTA order links the contractor, contract and web user to the DallaBex order through
        ' ConfirmationNumber, its external reference. The client's OrderID is stored as "" when
        ' Nothing.
        Dim dta As New GDta.GOrder
        dta.InternalRef.Value = GBGlobal.GB.InternalRef()
        dta.Partner_CompanyCode.Value = Session.CompanyCode.Value
        dta.Partner_Code.Value = Session.Header.ContractorId
        dta.Contract_CompanyCode.Value = Session.CompanyCode.Value
        dta.Contract_Code.Value = login.DefaultContractCode.Value
        dta.TicketSellerID.Value = login.User.Value
        dta.OrderDate.Value = order.OrderDate.Value
        dta.InsertDate.Value = Now
        dta.OrderID.Value = If(Information.OrderID, "")
        dta.ConfirmationNumber.Value = order.ExternalRef.Value
        If Not dta.AddNew() Then Throw Failure("DTA order")
        Return New OrderConfirmation With {.OrderID = order.ExternalRef.Value, .OrderItemConfirmations = confirmations.ToArray()}
    End Function

    Private Function FindTicket(ByVal Code As String) As GData.GTicket
        Dim tickets As New List(Of GData.GTicket)
        If Not GD.FindAllTickets(Session.CompanyCode, tickets) Then Throw Failure("Tickets")
        ' Reads all the company's tickets again for each item and returns Nothing when no code
        ' matches. Book turns that Nothing into error code 1.
        Return tickets.Find(Function(t) t.Code.Value = Code)
    End Function

    ''' <summary>
    ''' Each item is cancelled on its own and only failures are returned, so an empty array means
    ''' every item was cancelled.
    ''' </summary>
    Public Function CancelItems(ByVal ItemIdentifiers() As ItemIdentifier) As CancelationError() Implements IContractorService.CancelItems
        Dim errors As New List(Of CancelationError)
        For Each item As ItemIdentifier In If(ItemIdentifiers, {})
            Cancel(item.OrderItemID, item.ReservationNumber, errors)
        Next
        Return errors.ToArray()
    End Function

    Public Function CancelTicketItems(ByVal TicketItemIdentifiers() As TicketItemIdentifier) As CancelationError() Implements IContractorService.CancelTicketItems
        Dim errors As New List(Of CancelationError)
        For Each item As TicketItemIdentifier In If(TicketItemIdentifiers, {})
            ' A Nothing outer or inner list is skipped; each ticket's id and reservation are
            ' cancelled like a plain item.
            For Each ticket As TicketIdentifier In If(item.TicketItems, {})
                Cancel(ticket.TicketItemID, ticket.ReservationNumber, errors)
            Next
        Next
        Return errors.ToArray()
    End Function

    ''' <summary>Deletes the booked line of that reservation number and updates its order's total; an error when there is none.</summary>
    Private Sub Cancel(ByVal ItemId As String, ByVal ReservationNumber As String, ByVal Errors As List(Of CancelationError))
        Dim sale As New DallaBex.GSOOrder
        Dim order As New DallaBex.GOrder
        Dim total As New GBDouble
        ' The line is found by its reservation number, its external reference, in the current work
        ' table. None found gives error code 1.
        If Not sale.FindFromExternalRef(Session.CompanyCode, New GBString(If(ReservationNumber, "")), DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent) Then
            Errors.Add(New CancelationError With {.ItemId = ItemId, .ReservationNumber = ReservationNumber, .ErrorCode = 1, .ErrorMessage = "Unknown reservation " & ReservationNumber})
        ElseIf Not (sale.Delete(True) AndAlso order.Find(DallaBex.GDeclaration.EOrderWorkTable.EOWTCurrent, sale.OrderCompanyCode, sale.Order_Code) AndAlso order.CalculateTotalAmount(total)) Then
            Errors.Add(New CancelationError With {.ItemId = ItemId, .ReservationNumber = ReservationNumber, .ErrorCode = 2, .ErrorMessage = GBGlobal.GB.Error.ToString()})
        Else
            order.TotalAmount.Value = total.Value
            order.Update(True)
        End If
    End Sub

    ''' <summary>A permission is used when its access control says so; a reservation that no longer stands (cancelled) is reported with no permission status asked.</summary>
    Public Function CheckOrderConsumptionStatus(ByVal ConsumptionIdentifierList() As ConsumptionIdentifier) As ConsumptionItem() Implements IContractorService.CheckOrderConsumptionStatus
        Dim items As New List(Of ConsumptionItem)
        For Each identifier As ConsumptionIdentifier In If(ConsumptionIdentifierList, {})
            ' An empty serial asks for no permission. No permission or an unused one is reported
            ' Valid, so only a permission the back end marks used gives Used.
            Dim permission As Permission = If(String.IsNullOrEmpty(identifier.PermissionSerialNumber), Nothing, GetPermission(identifier.PermissionSerialNumber))
            items.Add(New ConsumptionItem With {.TicketItemId = identifier.TicketItemId, .ReservationId = identifier.ReservationId,
                      .Permission = If(permission IsNot Nothing AndAlso permission.IsUsed, PermissionStatusEnum.Used, PermissionStatusEnum.Valid)})
        Next
        Return items.ToArray()
    End Function

    ''' <summary>
    ''' Each back end answers these from its own access control.
    ''' </summary>
    Public MustOverride Function CheckOnlineStatus() As AccessLocationItem() Implements IContractorService.CheckOnlineStatus
    Public MustOverride Function BlockIdentifications(ByVal BlockIdentificationCallItems() As BlockIdentificationCallItem) As IdentificationError() Implements IContractorService.BlockIdentifications
    Public MustOverride Function UnblockIdentifications(ByVal Identifications() As Identification) As IdentificationError() Implements IContractorService.UnblockIdentifications
    Public MustOverride Function GetPermission(ByVal PermissionSerialNumber As String) As Permission Implements IContractorService.GetPermission
    Public MustOverride Function GetPermissions(ByVal Identification As Identification, ByVal StartDate As Date, ByVal StartDateSpecified As Boolean, ByVal EndDate As Date, ByVal EndDateSpecified As Boolean, ByVal OnlyValidOnes As Boolean) As Permission() Implements IContractorService.GetPermissions

    Public Function BlockPermissions(ByVal BlockPermissionCallItems() As BlockPermissionCallItem) As PermissionError() Implements IContractorService.BlockPermissions
        Dim serials As New List(Of String)
        For Each item As BlockPermissionCallItem In If(BlockPermissionCallItems, {})
            ' Serials are passed on as given; a Nothing call array sends nothing.
            serials.Add(item.PermissionSerialNumber)
        Next
        Return SendPermissionBlocking(serials, GHandShake.GGlobal.EACHS2Action.EACHS2AInsert)
    End Function

    Public Function UnblockPermissions(ByVal PermissionSerialNumbers() As String) As PermissionError() Implements IContractorService.UnblockPermissions
        ' The same path as blocking, with the delete action, so the blocking record for that
        ' serial is removed.
        Return SendPermissionBlocking(If(PermissionSerialNumbers, {}), GHandShake.GGlobal.EACHS2Action.EACHS2ADelete)
    End Function

    ''' <summary>One permission blocking a serial number, added or deleted on the HS2 server; each refused one gets its error.</summary>
    Private Function SendPermissionBlocking(ByVal Serials As IEnumerable(Of String), ByVal Action As GHandShake.GGlobal.EACHS2Action) As PermissionError()
        Dim errors As New List(Of PermissionError)
        ' One HS2 request per serial. A status other than Success adds error code 1 with the
        ' status name, and the loop goes on to the next serial.
        For Each serial As String In Serials
            Dim record As New GHandShake.GBlackListRecord With {.Action = Action, .UPID = serial,
                .BlockingType = GHandShake.GGlobal.EACHS2BlockingType.EACHS2BTPermissionBlocking, .BlockingReason = GHandShake.GGlobal.EACHS2BlockingReason.EACHS2BRTicketBlocked}
            Dim answer As GHandShake.GResponseView = SendHS2(Sub(r) r.AddBlacklistRecord(record))
            If answer.Status <> GHandShake.GResponseView.StatusEnum.Success Then errors.Add(New PermissionError With {.PermissionSerialNumber = serial, .ErrorCode = 1, .ErrorMessage = "Refused by the access control: " & answer.Status.ToString()})
        Next
        Return errors.ToArray()
    End Function

    ''' <summary>Sends a request made by Fill to the HS2 server of GSDControl.ini's [HS2] settings.</summary>
    Protected Shared Function SendHS2(ByVal Fill As Action(Of GHandShake.GRequest)) As GHandShake.GResponseView
        ' The ini under the suite's path is read again on every request, so changes to its [HS2]
        ' settings apply to the next call.
        Dim config As New GConfig(GBGlobal.GB.ConcatDirectoryFile(GBGlobal.GB.GPath, "ini\GSDControl.ini"))
        Dim request As New GHandShake.GRequest(config.HS2IssuerID, config.HS2ReceiverID)
        ' Fill adds the request's records. A Fill that adds none still sends the request, which
        ' the online check relies on.
        Fill(request)
        Return request.Send(config)
    End Function

    ''' <summary>The suite's installed version (HKEY_USERS\.Default\Software\IXNOREL\Installation, Version).</summary>
    Public Function GetVersion() As FENDEVOCommon.Version Implements IContractorService.GetVersion
        ' OpenSubKey returns Nothing when the key is missing, and VB's Using accepts Nothing.
        Using key As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.Users.OpenSubKey(".Default\Software\IXNOREL\Installation")
            ' With no key or value, ?. yields Nothing and the version number is Nothing instead of
            ' an exception.
            Return New FENDEVOCommon.Version With {.Number = CStr(key?.GetValue("Version"))}
        End Using
    End Function
End Class
