''' <summary>
''' Tests the catalog's XML handling. A catalog holding two product kinds, one price list and two
''' time-period kinds is serialized and read back, and derived types, nested arrays and values must
''' all survive the trip. Broken XML must yield False and leave the output Nothing. Catalog.clean
''' must set empty generic lists to Nothing at every nesting level while keeping filled lists and
''' leaving arrays alone. Both serialize and deserialize report success as a Boolean and hand their
''' result back through a ByRef argument.
''' </summary>
Public Class CatalogTests

    <Fact>
    Public Sub CatalogSurvivesSerializeAndDeserialize()
        Dim ticket As New TicketProduct("P1") With {.Name = {New LocalizedText(LanguageCodeEnum.de, "Erwachsene")},
            .PriceMaps = {New PriceMap() With {.ConsumerCategoryId = "ADULT", .PriceListId = {"PL1"}}}}
        Dim cap As New MerchandizeProduct("P2")
        Dim prices As New PriceList() With {.Id = "PL1", .PriceListItem = {
            New PriceListItem() With {.TimePeriodId = "T1", .Priority = 1, .UnitPrice = New Money() With {.Amount = 54.5D}}}}
        Dim catalog As New Catalog() With {.CatalogId = "C1", .Products = {ticket, cap}, .PriceLists = {prices},
            .TimePeriods = {New TimeRange() With {.Id = "T1"}, New WeekdayTimePeriodSeries() With {.Id = "T2", .GroupId = "G"}}}

        Dim xml As String = Nothing
        ' serialize returns True on success and writes the text into xml through its ByRef
        ' argument.
        Assert.True(Catalog.serialize(catalog, xml))
        Dim back As Catalog = Nothing
        Assert.True(Catalog.deserialize(xml, back))

        Assert.Equal("C1", back.CatalogId)
        Dim p1 = Assert.IsType(Of TicketProduct)(back.Products(0))
        Assert.Equal("Erwachsene", p1.Name(0).Text)
        Assert.Equal("PL1", p1.PriceMaps(0).PriceListId(0))
        ' Coding and Printing are never set above, so True is what the round trip yields for a
        ' ticket left at its defaults.
        Assert.True(p1.Coding)
        Assert.True(p1.Printing)
        Assert.Equal("P2", Assert.IsType(Of MerchandizeProduct)(back.Products(1)).Id)
        Dim item = back.PriceLists(0).PriceListItem(0)
        Assert.Equal(54.5D, item.UnitPrice.Amount)
        Assert.Equal("T1", item.TimePeriodId)
        Assert.Equal("T1", Assert.IsType(Of TimeRange)(back.TimePeriods(0)).Id)
        Assert.Equal("G", Assert.IsType(Of WeekdayTimePeriodSeries)(back.TimePeriods(1)).GroupId)
    End Sub

    <Fact>
    Public Sub DeserializeOfBrokenXmlAnswersFalse()
        Dim back As Catalog = Nothing
        ' The root element is opened but never closed. deserialize must answer False rather than
        ' throw, and must leave back as Nothing.
        Assert.False(Catalog.deserialize("<Catalog><CatalogId>", back))
        Assert.Null(back)
    End Sub

    ''' <summary>
    ''' A plain type with a generic list, a list of itself and an array, so clean can be checked at
    ''' several levels and on a non-generic collection.
    ''' </summary>
    Public Class Holder
        Public Property Empty As List(Of String)
        Public Property Items As List(Of Holder)
        Public Property Products As Product()
    End Class

    <Fact>
    Public Sub CleanDropsEmptyGenericListsAtEveryLevel()
        ' Both lists in inner are empty. Outer keeps one string and holds inner, so clean must go
        ' down through Items to reach them.
        Dim inner As New Holder() With {.Empty = New List(Of String), .Items = New List(Of Holder)}
        Dim outer As New Holder() With {.Empty = New List(Of String) From {"kept"}, .Items = New List(Of Holder) From {inner},
            .Products = New Product() {}}

        Catalog.clean(outer)

        Assert.Equal("kept", outer.Empty(0))
        ' inner is changed in place, not replaced.
        Assert.Same(inner, outer.Items(0))
        Assert.Null(inner.Empty)
        Assert.Null(inner.Items)
        ' Arrays are not generic collections: clean leaves them as they are.
        Assert.Empty(outer.Products)
    End Sub

End Class
