' A second row of a code that GData's database holds is refused by the table's key (GData.sql).

Partial Public Class GDataTests

    <Fact>
    Public Sub SecondCashierOrCurrencyOfACode_IsRefused_AndTheFirstStillLogsInOrIsFound()
        Dim other As New GCashier
        ' The fixture already seeded BOB (name BOB, password snow). This second row uses a
        ' different name and password, so what is found afterwards shows that the first row was
        ' kept.
        other.CompanyCode.Value = "1" : other.Code.Value = "BOB" : other.Name.Value = "Robert" : other.Password.Value = "rain"
        other.Profile_CompanyCode.Value = "1" : other.Profile_Code.Value = "SELL" : other.Valid.Value = True
        other.Calendar_CompanyCode.Value = "1" : other.Calendar_Code.Value = "OLD" : other.Calendar_Type.Value = GDeclaration.ECalendarType.ECATPrice
        ' AddNew returns False, and the SQLite constraint message is kept in GB.Error.
        Assert.False(other.AddNew(True))
        Assert.Contains("UNIQUE constraint failed: Cashier.CompanyCode, Cashier.Code", GBGlobal.GB.Error.ToString())
        Dim bob As New GCashier
        ' The seeded password snow still finds BOB, and the name read is the seeded one, not
        ' Robert.
        Assert.True(_fixture.GD.FindCashierAndAdministrator(_company, New GBString("BOB"), New GBString("snow"), bob))
        Assert.Equal("BOB", bob.Name.Value)

        Dim currency As New GCurrency With {.CurrencyType = GDeclaration.ECurrencyType.ECTIn}
        currency.CompanyCode.Value = "1" : currency.Code.Value = "752" : currency.CodeAlpha.Value = "kr" : currency.CodeIso.Value = "SEK"
        currency.Label.Value = "Other krona" : currency.CFormat.Value = "0.00"
        currency.CurrencyPrecision.Value = 0.01 : currency.CashPrecision.Value = 0.01 : currency.BusinessRound.Value = 0.01
        ' Currency 752 was seeded with the label Krona, so reading Krona afterwards shows the
        ' refused row changed nothing.
        Assert.False(currency.AddNew(True))
        Assert.Contains("UNIQUE constraint failed: TCurrency.CompanyCode, TCurrency.Code", GBGlobal.GB.Error.ToString())
        Dim krona As New GCurrency
        Assert.True(_fixture.GD.FindCurrency(_company, New GBString("752"), krona))
        Assert.Equal("Krona", krona.Label.Value)
    End Sub

    <Theory, InlineData(False), InlineData(True)>
    Public Sub SecondPriceGroupOfACode_IsRefused_AndTheFirstIsStillFound(ByVal sqlServer As Boolean)
        ' The test runs on each engine. MariaDB's message names the key values joined by a dash,
        ' while SQLite's names the key columns.
        _fixture.UseEngine(sqlServer)
        Dim other As New GPriceGroup With {.PGType = GDeclaration.EPriceGroupType.EPGDescribed, .Calendar_Type = GDeclaration.ECalendarType.ECATPrice}
        other.CompanyCode.Value = "1" : other.Code.Value = "WINTER" : other.Label.Value = "Other winter"
        other.Calendar_CompanyCode.Value = "1" : other.Calendar_Code.Value = "STAND"
        Assert.False(other.AddNew(True))
        Assert.Contains(If(sqlServer, "Duplicate entry '1-WINTER'", "UNIQUE constraint failed: PriceGroup.CompanyCode, PriceGroup.Code"), GBGlobal.GB.Error.ToString())
        Dim winter As New GPriceGroup
        ' If the find fails, the GB error text becomes the assertion's message.
        Assert.True(_fixture.GD.FindPriceGroup(_company, New GBString("WINTER"), winter), GBGlobal.GB.Error.ToString())
        Assert.Equal("Winter", winter.Label.Value)
    End Sub
End Class
