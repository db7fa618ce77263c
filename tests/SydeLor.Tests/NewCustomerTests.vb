' A customer created through ShowClient's create mode, on the workstation of SydeLorTests' fixture.
Partial Public Class SydeLorTests

    <Fact>
    Public Sub NewCustomersCode_IsTheCashDeskAndANumber()
        ' The last number, as GGC's Init finds it in a database that already holds the fixture's customers.
        _fixture.GGC.LastClientCode = 9
        _script.On("mdiClient", Sub(f)
                                    Script.Find(Of Control)(f, "mskName").Text = "Petit"
                                    Script.Find(Of Control)(f, "mskSurname").Text = "Lea"
                                    Script.Click(f, "cmdOK")
                                End Sub)
        _fixture.GWGC.ShowClient(Nothing, _fixture.GGC.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch, Nothing, "", False)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        ' Cash desk 01, then the next customer number on seven digits.
        Assert.Equal({"010000010"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Code FROM Client WHERE Name='Petit'"))
    End Sub
End Class
