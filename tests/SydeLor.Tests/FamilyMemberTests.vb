' A family's member picked in the customer list that frmMember's search opens (mode ECMFamily), on
' the workstation of SydeLorTests' fixture.
Partial Public Class SydeLorTests

    <Fact>
    Public Sub Member_CmdClient_PicksTheCustomerInTheList()
        _f.AddClient("010000004", "Garnier", "Luc")
        _script.On("frmFamilyList", Sub(f) Script.Click(f, "cmdNew")) _
               .On("mdiFamily", Sub(f)
                                    Script.Find(Of Control)(f, "mskLabel").Text = "Garnier"
                                    Script.Click(f, "cmdAdd")
                                End Sub) _
               .On("frmMember", Sub(f) Script.Click(f, "cmdClient")) _
               .On("frmClientList", Sub(f)
                                        Search(f, "GMaskName", "Garnier")
                                        Script.Click(f, "cmdOpen")
                                    End Sub) _
               .On("frmMember", Sub(f)
                                    Script.Find(Of CheckBox)(f, "chkFamilyChef").Checked = True
                                    Script.Click(f, "cmdOK")
                                End Sub) _
               .On("mdiFamily", Sub(f) Script.Click(f, "cmdOK")) _
               .On("frmFamilyList", Sub(f) Script.Click(f, "cmdClose"))
        _f.GWGC.ShowFamily(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _f.GGC.CompanyCode, Cashier(), True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"Garnier"}, _f.Query(_f.GGC.DSN, "SELECT F.Label FROM Family F, Member M WHERE M.Family_Code = F.Code AND M.Client_Code='010000004'"))
    End Sub
End Class
