' Example of the DTA contract library (012_WelbeLor): a catalog with two products and a price list
' is written to XML and read back, and an order confirmation with an error is written out.
Module Program

    ''' <summary>
    ''' Builds a catalog in memory, writes it to XML with Catalog.serialize, reads that XML back
    ''' into a new catalog and prints what came back, then writes an order confirmation to XML
    ''' through an XmlManager.
    ''' </summary>
    Sub Main()
        Dim catalog As New Catalog()
        catalog.CatalogId = "CAT-2026"

        Dim day As New TimeRange()
        day.Id = "TP-DAY"
        day.Name = New LocalizedText() {New LocalizedText(LanguageCodeEnum.de, "Tageskarte")}
        catalog.TimePeriods = New TimePeriod() {day}

        Dim adult As New TicketProduct("P-ADULT")
        adult.Name = New LocalizedText() {New LocalizedText(LanguageCodeEnum.de, "Erwachsene")}
        ' The PriceListId matches prices.Id below, which ties the adult ticket for category ADULT
        ' to that price list; the cap gets no price map.
        adult.PriceMaps = New PriceMap() {New PriceMap() With {.ConsumerCategoryId = "ADULT", .PriceListId = New String() {"PL-2026"}}}
        Dim cap As New MerchandizeProduct("P-CAP")
        cap.Name = New LocalizedText() {New LocalizedText(LanguageCodeEnum.de, "Mütze")}
        catalog.Products = New Product() {adult, cap}

        Dim prices As New PriceList()
        prices.Id = "PL-2026"
        prices.Name = New LocalizedText() {New LocalizedText(LanguageCodeEnum.de, "Preise 2026")}
        ' The first item is 54.5 CHF at priority 1 for TP-DAY. The second is 19.9 CHF at priority
        ' 2 with no time period, so its TimePeriodId stays Nothing and the loop below prints "-"
        ' for it.
        prices.PriceListItem = New PriceListItem() {
            New PriceListItem() With {.TimePeriodId = "TP-DAY", .Priority = 1, .UnitPrice = New Money() With {.Amount = 54.5D, .CurrencyCode = CurrencyCodeEnum.CHF}},
            New PriceListItem() With {.Priority = 2, .UnitPrice = New Money() With {.Amount = 19.9D, .CurrencyCode = CurrencyCodeEnum.CHF}}}
        catalog.PriceLists = New PriceList() {prices}

        Catalog.clean(catalog)
        ' xml starts as Nothing and is printed and passed to deserialize afterwards, so serialize
        ' is relied on to fill it.
        Dim xml As String = Nothing
        Console.WriteLine("serialize: " & Catalog.serialize(catalog, xml))
        Console.WriteLine(xml)

        ' The loops below read back's Products, PriceLists, TimePeriods and each Name(0), so back
        ' must be filled with all of them or these lines throw.
        Dim back As Catalog = Nothing
        Console.WriteLine("deserialize: " & Catalog.deserialize(xml, back))
        Console.WriteLine("Catalog " & back.CatalogId)
        For Each p As Product In back.Products
            ' GetType().Name shows which subclass came back from the XML: TicketProduct for
            ' P-ADULT and MerchandizeProduct for P-CAP.
            Console.WriteLine("  product " & p.Id & " (" & p.GetType().Name & "): " & p.Name(0).Text)
        Next
        For Each pl As PriceList In back.PriceLists
            Console.WriteLine("  price list " & pl.Id & ": " & pl.Name(0).Text)
            For Each item As PriceListItem In pl.PriceListItem
                Console.WriteLine("    " & item.UnitPrice.Amount & " " & item.UnitPrice.CurrencyCode.ToString() &
                                  ", priority " & item.Priority & ", time period " & If(item.TimePeriodId, "-"))
            Next
        Next
        For Each tp As TimePeriod In back.TimePeriods
            Console.WriteLine("  time period " & tp.Id & " (" & tp.GetType().Name & "): " & tp.Name(0).Text)
        Next

        ' One order confirmation: the first item was booked, the second failed.
        Dim confirmation As New OrderConfirmation()
        confirmation.OrderID = "ORD-1"
        confirmation.OrderItemConfirmations = New AbstractOrderItemConfirmation() {
            New OrderItemConfirmation() With {.OrderItemID = "1", .ReservationNumber = "R-100",
                .OrderError = New OrderError() With {.SuccessfulFlag = True}},
            New OrderItemConfirmation() With {.OrderItemID = "2",
                .OrderError = New OrderError() With {.SuccessfulFlag = False, .ErrorCode = 3016, .ErrorMessage = "Unique key violation."}}}
        Dim confirmationXml As String = Nothing
        Console.WriteLine("serialize: " & New XmlManager(GetType(OrderConfirmation)).serialize(confirmation, confirmationXml))
        Console.WriteLine(confirmationXml)
        Console.WriteLine("Order " & confirmation.OrderID)
        ' The array is typed AbstractOrderItemConfirmation, so each element is cast to
        ' OrderItemConfirmation; both elements here are of that type.
        For Each c As OrderItemConfirmation In confirmation.OrderItemConfirmations
            ' Item 1 prints "booked, reservation R-100" and item 2 prints "error 3016 Unique key
            ' violation.".
            Console.WriteLine("  item " & c.OrderItemID & ": " & If(c.OrderError.SuccessfulFlag, "booked, reservation " & c.ReservationNumber,
                              "error " & c.OrderError.ErrorCode & " " & c.OrderError.ErrorMessage))
        Next
    End Sub

End Module
