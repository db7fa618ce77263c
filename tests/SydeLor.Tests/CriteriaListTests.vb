' The criteria lists, filled from the rows that SydeLor's, DallaBex's and GData's message files ship, on the
' workstation of SydeLorTests' fixture.
Partial Public Class SydeLorTests

    ''' <summary>Chooses the item of a code in a criteria list; gives its label ("" when the list lacks it).</summary>
    Private Shared Function Choose(ByVal f As Form, ByVal list As String, ByVal code As String) As String
        ' Script.Find searches the whole control tree of the form, so the list may sit inside a
        ' tab page or a panel; a missing name throws, and the running step turns that into
        ' Script.Stuck.
        Dim combo As GXComboBox.GComboBox = Script.Find(Of GXComboBox.GComboBox)(f, list)
        ' The item is chosen by its bound code, not by its position or its text, so the test does
        ' not depend on the order in which the message rows fill the list.
        combo.BoundText = code
        ' A negative index means no item carries that code, and the empty label stands for it. In
        ' LimitCriteria_OffersTheCustomerCriteria the comparison code 4 gives "", which is why the
        ' expected text reads "35 27.1 27.2" with nothing between the count's space and 27.1.
        Return If(combo.SelectedIndex < 0, "", CType(combo.SelectedItem, GItem).Label)
    End Function

    <Fact>
    Public Sub SaleHistory_FilteredByAnAccountingDate_ListsThatDaysSales()
        ' Both are filled by the step, which runs while ShowSheet is held in the sheet's window,
        ' and are read only after ShowSheet returns.
        Dim label As String = Nothing, dates() As String = Nothing
        _script.On("mdiClient", Sub(f)
                                    ' The fourth tab holds the sale history grid TDBGridSale and
                                    ' its criteria.
                                    Script.Find(Of TabControl)(f, "SSTab").SelectedIndex = 3
                                    ' Ten days back is the accounting date of the fixture's first
                                    ' sale; the other sale, forty days back, must stay out of the
                                    ' list.
                                    Script.Find(Of Control)(f, "mskAccDate").Text = New GBDate(Today.AddDays(-10)).DateFormatString
                                    ' Choosing the criterion also captures its label, so the
                                    ' assertions check both that code 4 exists in the list and
                                    ' what the message file calls it.
                                    label = Choose(f, "GEcboAccCrit", "4")
                                    Script.Click(f, "cmdList")
                                    ' Column 0 of each visible row; with the fr-FR culture set for
                                    ' the test the date reads as dd/mm/yyyy, the same form as
                                    ' Today.AddDays(-10).ToString("d").
                                    dates = Script.Rows(f, "TDBGridSale", 0)
                                    ' Closing the sheet lets ShowSheet return; without it the
                                    ' script would wait until its time ran out and then close the
                                    ' window itself.
                                    Script.Click(f, "cmdCancel")
                                End Sub)
        ShowSheet("010000001")
        Assert.Equal("24.4", label)
        ' Exactly one row, the first sale; a second date here would mean criterion 4 let the older
        ' sale through.
        Assert.Equal({Today.AddDays(-10).ToString("d")}, dates)
    End Sub

    <Fact>
    Public Sub LimitCriteria_OffersTheCustomerCriteria_AndTheCustomerListIsFilteredByTheNewCriterion()
        ' offered gathers the number of criteria and the labels of three comparison codes into one
        ' string; found holds the customer codes listed by the new limit.
        Dim offered As String = Nothing, found() As String = Nothing
        ' The steps run in the order queued, each once, when its window is on top; frmLimit and
        ' frmLimitList appear twice because each comes back on top after the dialog it opened
        ' closes.
        _script.On("frmLimitList", Sub(f) Script.Click(f, "cmdNew")) _
               .On("frmLimit", Sub(f)
                                   ' A new limit MAR; cmdAdd opens the criterion dialog for it.
                                   Script.Find(Of Control)(f, "mskCode").Text = "MAR"
                                   Script.Find(Of Control)(f, "txtLabel").Text = "Martin"
                                   Script.Click(f, "cmdAdd")
                               End Sub) _
               .On("frmLimitCriteria", Sub(f)
                                           Dim criteria As ComboBox = Script.Find(Of ComboBox)(f, "cmbCriteria")
                                           ' The criterion is picked by its exact displayed text,
                                           ' the label 26.1 that the message file gives it.
                                           criteria.SelectedIndex = criteria.FindStringExact("26.1")
                                           ' Choose for 4 finds no item and returns ""; the later
                                           ' calls for 1 and 2 each select their item, so the
                                           ' comparison left chosen when cmdOK saves is the last
                                           ' one, 2.
                                           offered = criteria.Items.Count & " " & Choose(f, "GEComparison", "4") & Choose(f, "GEComparison", "1") & " " & Choose(f, "GEComparison", "2")
                                           ' Compared with the name Martin, the limit should pick
                                           ' out Martin Anna, customer 010000001.
                                           Script.Find(Of Control)(f, "txtVal").Text = "Martin"
                                           Script.Click(f, "cmdOK")
                                       End Sub) _
               .On("frmLimit", Sub(f) Script.Click(f, "cmdOK")) _
               .On("frmLimitList", Sub(f) Script.Click(f, "cmdClose")) _
               .On("frmClientList", Sub(f)
                                        ' GSelLimit is found as a plain Control and cast to its
                                        ' selector type; setting Code to MAR makes the saved limit
                                        ' the search's filter.
                                        CType(Script.Find(Of Control)(f, "GSelLimit"), GXSelector.GSelector).Code = "MAR"
                                        Script.Click(f, "cmdFind")
                                        found = Script.Rows(f, "TDBGrid1", 0)
                                        Script.Click(f, "cmdClose")
                                    End Sub)
        ' The limit list for customer criteria opens first and holds this call until its steps
        ' close it; the frmClientList step stays queued until ShowList opens the customer list.
        _fixture.GWGC.ShowLimitList(_fixture.GGC.CompanyCode, True, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)
        ' ShowList also asserts that no step failed or timed out, which covers the limit dialogs
        ' run before it.
        ShowList()
        ' The 35 customer criteria; a name is compared as different (1) or equal (2), not as greater (4).
        Assert.Equal("35 27.1 27.2", offered)
        Assert.Equal({"010000001"}, found)
    End Sub

    <Fact>
    Public Sub LimitCriteria_ACountryWithItsReference_APostalCodeAfterADate_AndAFullBirthDate_AreSavedAndListed()
        ' reference is the label of the country's reference, afterADate the state of three
        ' controls after a criterion switch, listed the values shown in the limit's list.
        Dim reference As String = Nothing, afterADate As String = Nothing, listed() As String = Nothing
        _script.On("frmLimitList", Sub(f) Script.Click(f, "cmdNew")) _
               .On("frmLimit", Sub(f)
                                   Script.Find(Of Control)(f, "mskCode").Text = "CTY"
                                   Script.Find(Of Control)(f, "txtLabel").Text = "Country"
                                   Script.Click(f, "cmdAdd")
                               End Sub) _
               .On("frmLimitCriteria", Sub(f)
                                           ' The Country (26.5): a reference from GData's message file, kept in LCType.
                                           Dim criteria As ComboBox = Script.Find(Of ComboBox)(f, "cmbCriteria")
                                           ' 26.5, the country, takes its values from a reference
                                           ' list; choosing code 8 in GEComboRef must give the
                                           ' label 127.8 and is saved as LCType 8.
                                           criteria.SelectedIndex = criteria.FindStringExact("26.5")
                                           reference = Choose(f, "GEComboRef", "8")
                                           ' FR as the value; the saved row reads 5|FR|8.
                                           Script.Find(Of Control)(f, "txtVal").Text = "FR"
                                           Script.Click(f, "cmdOK")
                                       End Sub) _
               .On("frmLimit", Sub(f) Script.Click(f, "cmdAdd")) _
               .On("frmLimitCriteria", Sub(f)
                                           ' The birth date (26.3), then the postal code (26.4): the date box gives way to the value box.
                                           Dim criteria As ComboBox = Script.Find(Of ComboBox)(f, "cmbCriteria")
                                           ' The date criterion is chosen first so that the switch
                                           ' to the postal code must hide the date box GMaskVal
                                           ' and show the text box txtVal.
                                           criteria.SelectedIndex = criteria.FindStringExact("26.3")
                                           criteria.SelectedIndex = criteria.FindStringExact("26.4")
                                           Script.Find(Of Control)(f, "txtVal").Text = "73320"
                                           ' Built after the value is typed, so the enabled state
                                           ' of cmdOK reflects a complete criterion; expected
                                           ' "False|True|True".
                                           afterADate = Script.Find(Of Control)(f, "GMaskVal").Visible & "|" & Script.Find(Of Control)(f, "txtVal").Visible & "|" & Script.Find(Of Button)(f, "cmdOK").Enabled
                                           Script.Click(f, "cmdOK")
                                       End Sub) _
               .On("frmLimit", Sub(f) Script.Click(f, "cmdAdd")) _
               .On("frmLimitCriteria", Sub(f)
                                           ' A full birth date (format 0), as typed.
                                           Dim criteria As ComboBox = Script.Find(Of ComboBox)(f, "cmbCriteria")
                                           ' A date criterion takes its value in GMaskVal; typed
                                           ' as dd/mm/yyyy, it must be saved unchanged with LCType
                                           ' 0.
                                           criteria.SelectedIndex = criteria.FindStringExact("26.3")
                                           Script.Find(Of Control)(f, "GMaskVal").Text = "15/06/1980"
                                           Script.Click(f, "cmdOK")
                                       End Sub) _
               .On("frmLimit", Sub(f)
                                   ' Column 2 of the criteria list, in the order the three were
                                   ' added: FR, 73320, 15/06/1980.
                                   listed = Script.Rows(f, "List", 2)
                                   Script.Click(f, "cmdOK")
                               End Sub) _
               .On("frmLimitList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowLimitList(_fixture.GGC.CompanyCode, True, DallaBex.GDeclaration.ERefCriteriaType.ERCTClient)
        ' Stuck holds the first exception or timeout text, which becomes the failure message.
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal("127.8", reference)
        Assert.Equal("False|True|True", afterADate)
        Assert.Equal({"FR", "73320", "15/06/1980"}, listed)
        ' The rows come back ordered by criterion code 3, 4, 5 (birth date, postal code, country),
        ' each as criterion|value|LCType, so the expected array does not depend on the order of
        ' saving.
        Assert.Equal({"3|15/06/1980|0", "4|73320|0", "5|FR|8"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Criteria || '|' || Val || '|' || LCType FROM LimitCriteria WHERE Limit_Code='CTY' ORDER BY Criteria"))
    End Sub

    <Fact>
    Public Sub LimitCriteria_AnAmountAloneChanged_CanBeConfirmed()
        ' The order amount as a criterion of the amount kind (the criteria that GGC's Init defines have none), in the
        ' saved search AMT of the order list: 100.
        _fixture.Execute(_fixture.GGC.DSN, "INSERT INTO RefCriteria (Code, DataType, ComparisonFlag) VALUES (@p0, @p1, 63)", CInt(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderAmount), CInt(DallaBex.GDeclaration.EDataType.EDTAmount))
        ' Links the order criteria type to the new criterion, so a limit of type ERCTOrder can
        ' hold it.
        _fixture.Execute(_fixture.GGC.DSN, "INSERT INTO CriteriaType (Code, RefCriteriaCode) VALUES (@p0, @p1)", CInt(DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder), CInt(DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderAmount))
        ' The limit and its criterion are written through the business objects before any window
        ' opens; AddNew(True) and AddNewLimitCriteria return False on failure, with the cause in
        ' GB.Error.
        Dim limit As New DallaBex.GLimit
        limit.CompanyCode.Value = "1" : limit.Code.Value = "AMT" : limit.Label.Value = "Amount" : limit.CriteriaTypeCode = DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder
        Assert.True(limit.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim criterion As New DallaBex.GLimitCriteria
        criterion.CompanyCode.Value = "1" : criterion.Limit_Code.Value = "AMT" : criterion.Criteria = DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderAmount
        ' The saved value 100 is what the dialog opens with; only the amount is then changed.
        criterion.Comparison = DallaBex.GDeclaration.EComparison.ECEgal : criterion.Val.Value = "100"
        Assert.True(_fixture.GGC.AddNewLimitCriteria(criterion, True), GBGlobal.GB.Error.ToString())
        Dim ok As Boolean
        ' cmdOpen in the limit list and then in the limit sheet leads to the criterion dialog of
        ' AMT.
        _script.On("frmLimitList", Sub(f) Script.Click(f, "cmdOpen")) _
               .On("frmLimit", Sub(f) Script.Click(f, "cmdOpen")) _
               .On("frmLimitCriteria", Sub(f)
                                           ' GNumVal is the amount box; 150 replaces 100.
                                           Script.Find(Of Control)(f, "GNumVal").Text = "150"
                                           ok = Script.Find(Of Button)(f, "cmdOK").Enabled
                                           ' When OK is disabled the step cancels instead, so the
                                           ' chain still runs to its end and the failure shows as
                                           ' ok being False rather than as a timeout.
                                           Script.Click(f, If(ok, "cmdOK", "cmdCancel"))
                                       End Sub) _
               .On("frmLimit", Sub(f) Script.Click(f, "cmdOK")) _
               .On("frmLimitList", Sub(f) Script.Click(f, "cmdClose"))
        _fixture.GWGC.ShowLimitList(_fixture.GGC.CompanyCode, True, DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.True(ok)
        ' The stored value changes from 100 to 150 only if cmdOK took the edit.
        Assert.Equal({"150"}, _fixture.Query(_fixture.GGC.DSN, "SELECT Val FROM LimitCriteria WHERE Limit_Code='AMT'"))
    End Sub

    <Fact>
    Public Sub OrderAndPaymentLists_CriteriaListsFilterByTheDate_AndBySendingToHome()
        ' Each list's step appends a label and then the codes it listed, in turn; String.Join
        ' gives "" for an empty grid, which marks a filter that lists nothing.
        Dim orders As New List(Of String), payments As New List(Of String)
        ' A blank cashier, shared by both lists.
        Dim cashier As New GData.GCashier
        _script.On("frmOrderList", Sub(f)
                                       ' Today is the date of the fixture's order and of its
                                       ' payment order.
                                       Script.Find(Of Control)(f, "mskOrderDate").Text = New GBDate(Today).DateFormatString
                                       ' Code 4 must list the order of today and code 0 none:
                                       ' expected 1.4, 010000000001, 1.0, "".
                                       For Each code As String In {"4", "0"}
                                           orders.Add(Choose(f, "GEcboOrderCrit", code))
                                           Script.Click(f, "cmdList")
                                           orders.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                       Next
                                       ' cmdClean clears the date and its criterion so that only
                                       ' the send-to-home choice filters the next listing.
                                       Script.Click(f, "cmdClean")
                                       orders.Add(Choose(f, "GEcboSendToHome", "1"))
                                       Script.Click(f, "cmdList")
                                       orders.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                       Script.Click(f, "cmdClose")
                                   End Sub) _
               .On("frmPaymentOrderList", Sub(f)
                                              ' With the customer's code, so that other customers' payment orders of today stay out.
                                              Script.Find(Of Control)(f, "mskClientCode").Text = "010000001"
                                              Script.Find(Of Control)(f, "mskPayDate").Text = New GBDate(Today).DateFormatString
                                              ' For payment orders, code 4 lists today's and code
                                              ' 2 lists none.
                                              For Each code As String In {"4", "2"}
                                                  payments.Add(Choose(f, "GEcboPayCrit", code))
                                                  Script.Click(f, "cmdList")
                                                  payments.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                              Next
                                              Script.Click(f, "cmdClose")
                                          End Sub)
        ' The order list's call returns when its step closes it; the payment list's step waits in
        ' the queue until the second call opens that window.
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, cashier, True, "", False)
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, cashier, True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"1.4", "010000000001", "1.0", "", "3.1", "010000000001"}, orders)
        Assert.Equal({"1.4", "010000000001", "1.2", ""}, payments)
    End Sub

    <Fact>
    Public Sub OrderList_OfACompanyWithAnOrderStatusList_ListsTheOrdersOfTheStatusChosen()
        ' The status list OST, as GGC's Init copies it into tmpInfoLabel, and Martin Anna's order confirmed (CF).
        _fixture.Execute(_fixture.GGC.DSN, "INSERT INTO tmpInfoLabel (InfoType, CompanyCode, InfoList_Code, Code, Label) VALUES (@p0, '1', 'OST', 'CF', 'Confirmed')", CInt(DallaBex.GDeclaration.EInfoLabelType.EILTList))
        ' The order's current status is kept so the Finally block can put it back.
        Dim status As String = _fixture.Query(_fixture.GGC.DSN, "SELECT Status_ListCode FROM CurrentOrder WHERE Code='010000000001'")(0)
        _fixture.Execute(_fixture.GGC.DSN, "UPDATE CurrentOrder SET Status_ListCode='CF' WHERE Code='010000000001'")
        Dim listed() As String = Nothing
        _script.On("frmOrderList", Sub(f)
                                       ' Only the choice matters here; its label is not checked.
                                       Choose(f, "GcboStatus", "CF")
                                       Script.Click(f, "cmdList")
                                       listed = Script.Rows(f, "TDBGrid1", 1)
                                       ' The list keeps its fields between openings, so they are
                                       ' cleared before closing to leave later tests an empty
                                       ' search.
                                       Script.Click(f, "cmdClean")
                                       Script.Click(f, "cmdClose")
                                   End Sub)
        ' Set before the list opens, so the status list is taken from OST.
        _fixture.GGC.CConfig.OrderStatusList.Value = "OST"
        Try
            _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, New GData.GCashier, True, "", False)
        Finally
            ' Put back whatever happens in the list, since the fixture and its database are shared
            ' with every other test of the class.
            _fixture.GGC.CConfig.OrderStatusList.Value = ""
            _fixture.Execute(_fixture.GGC.DSN, "UPDATE CurrentOrder SET Status_ListCode=@p0 WHERE Code='010000000001'", status)
        End Try
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"010000000001"}, listed)
    End Sub

    <Fact>
    Public Sub OrderAndPaymentLists_AfterTheirSavedSearchIsCleaned_FilterByTheFields()
        ' Each list's saved search of Martin Anna: her orders (ORD), then her payment orders (PAY).
        For Each search As Object() In {New Object() {"ORD", DallaBex.GDeclaration.ERefCriteriaType.ERCTOrder, DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAOrderClientCode},
                                        New Object() {"PAY", DallaBex.GDeclaration.ERefCriteriaType.ERCTPaymentOrder, DallaBex.GDeclaration.ERefCriteriaAdvanced.ERCAPayOrderClientCode}}
            ' Each pass makes a saved search of the list's criteria type with one criterion:
            ' customer code equal to 010000001.
            Dim limit As New DallaBex.GLimit
            limit.CompanyCode.Value = "1" : limit.Code.Value = search(0) : limit.Label.Value = "Martin" : limit.CriteriaTypeCode = search(1)
            Assert.True(limit.AddNew(True), GBGlobal.GB.Error.ToString())
            Dim criterion As New DallaBex.GLimitCriteria
            criterion.CompanyCode.Value = "1" : criterion.Limit_Code.Value = search(0) : criterion.Criteria = search(2)
            criterion.Comparison = DallaBex.GDeclaration.EComparison.ECEgal : criterion.Val.Value = "010000001"
            Assert.True(_fixture.GGC.AddNewLimitCriteria(criterion, True), GBGlobal.GB.Error.ToString())
        Next
        ' Then, the search cleaned, a customer who has none. Each list keeps its fields from one opening to the next:
        ' it is cleaned first and last.
        Dim listed As New List(Of String)
        For Each list As String() In {New String() {"frmOrderList", "ORD"}, New String() {"frmPaymentOrderList", "PAY"}}
            ' Copied into a local declared inside the loop, so each step's lambda sees its own
            ' search code.
            Dim search As String = list(1)
            _script.On(list(0), Sub(f)
                                    ' Cleaned first, since the list may come back with fields from
                                    ' an earlier opening.
                                    Script.Click(f, "cmdClean")
                                    CType(Script.Find(Of Control)(f, "GSelLimit"), GXSelector.GSelector).Code = search
                                    Script.Click(f, "cmdList")
                                    listed.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                    Script.Click(f, "cmdClean")
                                    ' 010000003 matches no customer of the fixture, so this
                                    ' listing must come back empty.
                                    Script.Find(Of Control)(f, "mskClientCode").Text = "010000003"
                                    Script.Click(f, "cmdList")
                                    listed.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                    Script.Click(f, "cmdClean")
                                    Script.Click(f, "cmdClose")
                                End Sub)
        Next
        _fixture.GWGC.ShowOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, New GData.GCashier, True, "", False)
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, New GData.GCashier, True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        ' Order list then payment list, each giving Martin Anna's entry through the saved search
        ' and nothing for the typed code.
        Assert.Equal({"010000000001", "", "010000000001", ""}, listed)
    End Sub

    <Fact>
    Public Sub PaymentOrderList_AnExternalReferenceAlone_OrAPaymentDateAlone_ListsItsPaymentOrder()
        Dim payment As New DallaBex.GPaymentOrder
        ' A payment order of Durand Paul, dated 400 days back and carrying an external reference,
        ' so it can be found by either field alone.
        payment.CompanyCode.Value = "1" : payment.Code.Value = "010000000018" : payment.Client_Code.Value = "010000002" : payment.Amount.Value = 30 : payment.PaymentDate.Value = Today.AddDays(-400)
        payment.CurrencyCode.Value = "EUR" : payment.Currency_CompanyCode.Value = "1" : payment.ExternalRef.Value = "WEB-18"
        Assert.True(payment.AddNew(True), GBGlobal.GB.Error.ToString())
        Dim found() As String = Nothing, byDate() As String = Nothing
        _script.On("frmPaymentOrderList", Sub(f)
                                              Script.Click(f, "cmdClean")
                                              Script.Find(Of Control)(f, "mskRef").Text = "WEB-18"
                                              Script.Click(f, "cmdList")
                                              found = Script.Rows(f, "TDBGrid1", 1)
                                              Script.Click(f, "cmdClean")
                                              ' cmdClean has removed the reference, so the date
                                              ' alone is tried here.
                                              Script.Find(Of Control)(f, "mskPayDate").Text = New GBDate(Today.AddDays(-400)).DateFormatString
                                              Script.Click(f, "cmdList")
                                              byDate = Script.Rows(f, "TDBGrid1", 1)
                                              Script.Click(f, "cmdClean")
                                              Script.Click(f, "cmdClose")
                                          End Sub)
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, New GData.GCashier, True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"010000000018"}, found)
        Assert.Equal({"010000000018"}, byDate)
    End Sub

    <Fact>
    Public Sub PaymentOrderList_SortedByEitherCompanyColumn_KeepsItsPaymentOrders()
        Dim sorted As New List(Of String)
        _script.On("frmPaymentOrderList", Sub(f)
                                              Script.Find(Of Control)(f, "mskClientCode").Text = "010000001"
                                              Script.Click(f, "cmdList")
                                              ' The payment type's company (5), then the currency's (3).
                                              For Each column As Integer In {5, 3}
                                                  ' ClickHeader is given the grid and a column index;
                                                  ' after each click the grid must still list the one
                                                  ' payment order.
                                                  ClickHeader(Script.Find(Of DataGridView)(f, "TDBGrid1"), column)
                                                  sorted.Add(String.Join(",", Script.Rows(f, "TDBGrid1", 1)))
                                              Next
                                              Script.Click(f, "cmdClean")
                                              Script.Click(f, "cmdClose")
                                          End Sub)
        _fixture.GWGC.ShowPayOrderList(Nothing, DallaBex.GDeclaration.ECallMode.ECMSearch, _fixture.GGC.CompanyCode, New GBString, New GData.GCashier, True)
        Assert.True(_script.Stuck Is Nothing, _script.Stuck)
        Assert.Equal({"010000000001", "010000000001"}, sorted)
    End Sub
End Class
