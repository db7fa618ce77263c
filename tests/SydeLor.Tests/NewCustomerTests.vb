''' <summary>A customer created through ShowClient's create mode, on the workstation of SydeLorFixture.</summary>
Public Class NewCustomerTests
    Implements IClassFixture(Of SydeLorFixture)

    Private ReadOnly _f As SydeLorFixture

    Public Sub New(ByVal fixture As SydeLorFixture)
        _f = fixture
        Threading.Thread.CurrentThread.CurrentCulture = Globalization.CultureInfo.DefaultThreadCurrentCulture
    End Sub

    <Fact>
    Public Sub NewCustomersCode_IsTheCashDeskAndANumber()
        Dim script As New Script
        script.On("mdiClient", Sub(f)
                                   Script.Find(Of Control)(f, "mskName").Text = "Blanc"
                                   Script.Find(Of Control)(f, "mskSurname").Text = "Eve"
                                   Script.Click(f, "cmdOK")
                               End Sub)
        _f.GWGC.ShowClient(Nothing, _f.GGC.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch, Nothing, "", False)
        Assert.True(script.Stuck Is Nothing, script.Stuck)
        ' Cash desk 01, then the next customer number on seven digits.
        Assert.Matches("^01[0-9]{7}$", Assert.Single(_f.Query(_f.GGC.DSN, "SELECT Code FROM Client WHERE Name='Blanc'")))
    End Sub
End Class
