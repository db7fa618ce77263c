Imports DallaBex

' A second customer of a code that DallaBex's database holds is refused by the table's key (DallaBex.sql).

Partial Public Class DallaBexTests

    <Fact>
    Public Sub SecondCustomerOfACode_IsRefused_AndTheFirstIsStillFound()
        _fixture.AddClient("320000011", "First")
        Dim other As New GClient
        other.CompanyCode.Value = "1" : other.Code.Value = "320000011" : other.Name.Value = "Second"
        Assert.False(other.AddNew(True))
        Assert.Contains("UNIQUE constraint failed: Client.CompanyCode, Client.Code", GBGlobal.GB.Error.ToString())
        Dim found As New GClient
        Assert.True(_fixture.GGC.FindClient(_company, other.Code, found))
        Assert.Equal("First", found.Name.Value)
    End Sub
End Class
