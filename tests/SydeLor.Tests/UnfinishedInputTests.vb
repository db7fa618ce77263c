' Windows met in a state that their code must bear: a current family without a sale operation, a
' date half typed, an amount cleared; on the workstation of SydeLorTests' fixture.
Partial Public Class SydeLorTests

    ''' <summary>
    ''' A current family is set with only a code and no sale operation, and ShowClient is called in
    ''' search mode with UseOfFamily:=1. The test expects the family list to be opened during that
    ''' call.
    ''' </summary>
    <Fact>
    Public Sub FamilyView_OfTheCurrentFamily_WithoutASaleOperation_OpensTheFamilyList()
        Dim opened As Boolean
        ' The handler records that the list appeared and then closes it, so the family path can
        ' finish and ShowClient can return.
        _script.On("frmFamilyList", Sub(f)
                                        opened = True
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        ' The family lives on the fixture's shared GGC, so it is reset in the Finally block even
        ' if ShowClient throws; otherwise later tests would see it.
        _fixture.GGC.Family = New DallaBex.GFamily
        _fixture.GGC.Family.Code.Value = "F09"
        Try
            _fixture.GWGC.ShowClient(Nothing, _fixture.GGC.CompanyCode, True, True, True, True, True, True, New GBString, DallaBex.GDeclaration.ECallMode.ECMSearch, UseOfFamily:=1)
        Finally
            _fixture.GGC.Family = Nothing
        End Try
        ' Stuck is used as the failure message, so a value other than Nothing both fails the test
        ' and explains why.
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.True(opened)
    End Sub

    ''' <summary>A click on a column header of the grid (the first by default), as the mouse gives it.</summary>
    Private Shared Sub ClickHeader(ByVal grid As DataGridView, Optional ByVal column As Integer = 0)
        ' DataGridView has no public member that raises a header click, so the protected
        ' OnColumnHeaderMouseClick is invoked through reflection. Row index -1 marks the header
        ' row, and the event is a single left click at 0,0.
        GetType(DataGridView).GetMethod("OnColumnHeaderMouseClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(grid, {New DataGridViewCellMouseEventArgs(column, -1, 0, 0, New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0))})
    End Sub

    <Fact>
    Public Sub SaleAndMilesHeaders_WithADateHalfTyped_KeepTheSheetOpen()
        ' Both date masks are left holding the half-typed "12/0" before the sale and miles headers
        ' are clicked. There is no assertion here: the clicks must simply not throw, and Cancel
        ' must still close the sheet.
        _script.On("mdiClient", Sub(f)
                                    For Each field As String In {"mskOpeDate", "mskMOpeDate"}
                                        Script.Find(Of Control)(f, field).Text = "12/0"
                                    Next
                                    ClickHeader(Script.Find(Of DataGridView)(f, "TDBGridSale"))
                                    ClickHeader(Script.Find(Of DataGridView)(f, "TDBGridMiles"))
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
    End Sub

    <Fact>
    Public Sub PaymentOrderSheet_AmountCleared_ThenACurrencyChosen()
        Dim amount As String = Nothing
        ' The list first gets a client code and a new order. After the order is cancelled and the
        ' prompt is answered Yes, a second handler for the same form closes it.
        _script.On("frmPaymentOrderList", Sub(f)
                                              Script.Find(Of Control)(f, "mskClientCode").Text = "010000002"
                                              Script.Click(f, "cmdNew")
                                          End Sub) _
               .On("mdiPaymentOrder", Sub(f)
                                          Dim currency As GXComboBox.GComboBox = Script.Find(Of GXComboBox.GComboBox)(f, "GcboCurrency")
                                          Script.Find(Of Control)(f, "mskAmount").Text = ""
                                          ' Setting -1 first makes the move to index 0 a real
                                          ' change, even if the first currency was already
                                          ' selected.
                                          currency.SelectedIndex = -1
                                          currency.SelectedIndex = 0
                                          ' The amount is read after the currency change. With the
                                          ' field cleared beforehand, the test expects "0".
                                          amount = Script.Find(Of Control)(f, "mskAmount").Text
                                          Script.Click(f, "cmdCancel")
                                      End Sub) _
               .On("MessageBoxForm", Sub(f) f.DialogResult = DialogResult.Yes) _
               .On("frmPaymentOrderList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMModification, _fixture.GGC.CompanyCode, New GBString, Cashier(), True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal("0", amount)
    End Sub
End Class
