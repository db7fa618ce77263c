' Caches reference data for the sales program in shared dictionaries, so most kinds of item are
' fetched from GGlobal.GDI once per id until Reset. Action pads and data presentations are fetched
' through the object's own Find instead. Overloads that take GBString pairs, GCodeAndCompany keys
' or ticket keys turn their arguments into a string id with GGBasic.FormatId and pass it to one
' string-keyed getter per kind. That getter returns Nothing for an empty id and fills the cache on
' a miss. It stores Nothing when the lookup fails, so the search is not repeated, and reports a
' critical error through GBasicGBGlobal_definst.GB.Error.InitWithString whenever the cached value
' is Nothing. Tickets are cached under two key shapes, so the product-id route and the category-id
' route share results.
Imports GBasic.GDeclaration
Imports GBasic

''' <summary>
''' All members are Shared and the constructor is private, so every cache is process-wide and shared
''' by all callers of the class.
''' </summary>
Public NotInheritable Class GDataProxy
    ''' <summary>
    ''' Each member's position is passed as the second argument of GGlobal.MMessage.FindMessage to
    ''' pick the not-found text. Members are numbered implicitly from ProductNotFound as 0 to
    ''' TaxNotFound as 23, so inserting or reordering members changes which message each getter
    ''' reports.
    ''' </summary>
    Private Enum Error_Renamed
        ProductNotFound
        PaymentTypeNotFound
        CurrencyNotFound
        ContractCustomerNotFound
        PriceGroupNotFound
        CompanyNotFound
        ProductTypeNotFound
        CustomerTypeNotFound
        UnitNotFound
        CashierNotFound
        MoreInfoNotFound
        SupportNotFound
        CashDeskModelNotFound
        CashDeskNotFound
        CalendarNotFound
        PrintingFormatNotFound
        ValidityNotFound
        GroupNotFound
        ActionPadNotFound
        DataPresentationNotFound
        InfoListNotFound
        InfoListItemsNotFound
        InfoListItemNotFound
        TaxNotFound
    End Enum
    ''' <summary>
    ''' Holds a single cash desk for the company last asked of GetCentral. It is not keyed by
    ''' company, so asking for another company replaces it.
    ''' </summary>
    Private Shared _central As GCashDesk
    ''' <summary>
    ''' Each dictionary maps an id string to the loaded object, or to Nothing when the lookup
    ''' failed. ContainsKey therefore means the id was already tried, not that it was found.
    ''' </summary>
    Private Shared _validities As New Dictionary(Of String, GValidity)
    Private Shared _currencies As New Dictionary(Of String, GCurrency)
    Private Shared _paymentTypes As New Dictionary(Of String, GPaymentType)
    Private Shared _contractCustomers As New Dictionary(Of String, GContractCustomer)
    Private Shared _priceGroups As New Dictionary(Of String, GPriceGroup)
    Private Shared _companies As New Dictionary(Of String, GCompany)
    Private Shared _productTypes As New Dictionary(Of String, GProductType)
    Private Shared _customerTypes As New Dictionary(Of String, GCustomerType)
    Private Shared _units As New Dictionary(Of String, GUnit)
    Private Shared _moreInfos As New Dictionary(Of String, GMoreInfo)
    Private Shared _supports As New Dictionary(Of String, GSupport)
    Private Shared _cashDeskModels As New Dictionary(Of String, GCashDeskModel)
    Private Shared _cashDesks As New Dictionary(Of String, GCashDesk)
    ''' <summary>
    ''' Holds entries under two key shapes: GetTicketKeyA builds one from a product id, and
    ''' GetTicketKeyB builds one from product, consumer and validity ids. A found ticket is stored
    ''' under both shapes; a failed lookup is stored only under the key that was asked for.
    ''' </summary>
    Private Shared _tickets As New Dictionary(Of String, GTicket)
    Private Shared _calendars As New Dictionary(Of String, GCalendar)
    Private Shared _printingFormats As New Dictionary(Of String, GPrintingFormat)
    Private Shared _cashiers As New Dictionary(Of String, GCashier)
    Private Shared _groups As New Dictionary(Of String, GGroup)
    Private Shared _infoLists As New Dictionary(Of String, GInfoList)
    ''' <summary>
    ''' Caches whole item lists per info-list id, while _infoItems caches single items per
    ''' parent-child id. The two caches are filled independently, so an item already loaded as part
    ''' of a list is searched again when asked for alone.
    ''' </summary>
    Private Shared _infoListItems As New Dictionary(Of String, List(Of GInfoListItem))
    Private Shared _infoItems As New Dictionary(Of String, GInfoListItem)
    Private Shared _actionPads As New Dictionary(Of String, GActionPad)
    ''' <summary>
    ''' Keys here are the company code, a dash and the number of the data type. This is the one
    ''' cache that ResetDataPresentation clears on its own.
    ''' </summary>
    Private Shared _dataPresentation As New Dictionary(Of String, GDataPresentation)
    Private Shared _taxes As New Dictionary(Of String, GTax)

    ''' <summary>
    ''' Private constructor keeps the class from being instantiated; callers use the Shared members
    ''' only.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Looks a ticket up by product id, optionally within a price category. The product id carries
    ''' a company code, a code and a validity usage, and GGBasic splits these out for the finders.
    ''' </summary>
    Public Shared Function GetTicket(ByVal priceCategoryId As String, ByVal productId As String) As GTicket
        ' An empty productId returns Nothing without caching and without an error. An empty
        ' priceCategoryId is allowed and means the search runs without a price category.
        If String.IsNullOrEmpty(productId) Then Return Nothing
        ' Example: priceCategoryId "P" and productId "X" give the key "P##X"; an empty price
        ' category gives just "X".
        Dim key As String = GetTicketKeyA(priceCategoryId, productId)
        If Not _tickets.ContainsKey(key) Then
            Dim newTicket As New GTicket
            ' OrElse skips the price-group search when there is no price category. Otherwise that
            ' search runs first, and only its failure leads to the search without a price group.
            If (String.IsNullOrEmpty(priceCategoryId) OrElse (Not GGlobal.GDI.FindTicketWithoutKeyInPG(GGBasic.GetCompanyCodeFromId(priceCategoryId), GGBasic.GetCodeFromId(priceCategoryId), GGBasic.GetCompanyCodeFromId(productId), GGBasic.GetCodeFromId(productId), GGBasic.GetValidityUnitFromId(productId), newTicket))) Then
                ' The fallback search starts from a fresh GTicket rather than reusing the instance
                ' that was handed to the failed price-group search.
                newTicket = New GTicket
                If (Not GGlobal.GDI.FindTicketWithoutKey(GGBasic.GetCompanyCodeFromId(productId), GGBasic.GetCodeFromId(productId), GGBasic.GetValidityUnitFromId(productId), newTicket)) Then newTicket = Nothing
            End If
            ' The result, found or Nothing, is stored under the requested key. A ticket found only
            ' by the fallback is therefore returned later for this price category as well. A miss
            ' is not searched again until Reset.
            _tickets(key) = newTicket
            ' A found ticket is also stored under the category-based key. That key is built from
            ' the ticket's own product type, customer type and unit fields, plus the usage taken
            ' from productId, so the four-id overload hits the cache for the same ticket.
            If Not newTicket Is Nothing Then _tickets(GetTicketKeyB(priceCategoryId, newTicket, GGBasic.GetValidityUnitFromId(productId))) = newTicket
        End If
        ' This runs on every call whose cached value is Nothing, including cached misses, so the
        ' error is reported again each time. The detail text joins the price category code, the
        ' product code and the usage.
        If _tickets(key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ProductNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetTicket", GGBasic.GetCodeFromId(priceCategoryId).Value & " " & GGBasic.GetCodeFromId(productId).Value & GGBasic.GetValidityUnitFromId(productId).ToString, "", 0, "")
        Return _tickets(key)
    End Function
    ''' <summary>
    ''' Looks a ticket up by its product, consumer and validity category ids, optionally within a
    ''' price category. The validity id also carries the usage number.
    ''' </summary>
    Public Shared Function GetTicket(ByVal priceCategoryId As String, ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As GTicket
        ' If any of the three category ids is empty, the method returns Nothing without caching
        ' and without an error. An empty price category id is allowed.
        If String.IsNullOrEmpty(productCategoryId) Or String.IsNullOrEmpty(consumerCategoryId) Or String.IsNullOrEmpty(validityCategoryId) Then Return Nothing
        ' Example: price "P", product "A", consumer "B" and validity "C" give "P##A##B##C";
        ' without a price category the key is "A##B##C".
        Dim key As String = GetTicketKeyB(priceCategoryId, productCategoryId, consumerCategoryId, validityCategoryId)
        If Not _tickets.ContainsKey(key) Then
            ' The ids are converted to GCodeAndCompany keys because this overload of the finders
            ' takes keys rather than separate code strings.
            Dim priceGroupKey As GCodeAndCompany = GetKeyFromId(priceCategoryId)
            Dim productTypeKey As GCodeAndCompany = GetKeyFromId(productCategoryId)
            Dim customerTypeKey As GCodeAndCompany = GetKeyFromId(consumerCategoryId)
            Dim unitKey As GCodeAndCompany = GetKeyFromId(validityCategoryId)
            ' The usage is read from the validity id, not from the unit key, and is passed
            ' separately to both searches.
            Dim usage As Short = GGBasic.GetValidityUnitFromId(validityCategoryId)
            Dim newTicket As New GTicket
            ' Same order as the product-id overload: the price-group search runs first when a
            ' price category is given, and a search without a price group runs only if it fails.
            If String.IsNullOrEmpty(priceCategoryId) OrElse Not (GGlobal.GDI.FindTicketWithoutKeyInPG(priceGroupKey, productTypeKey, customerTypeKey, unitKey, usage, newTicket)) Then
                newTicket = New GTicket
                If (Not GGlobal.GDI.FindTicketWithoutKey(productTypeKey, customerTypeKey, unitKey, usage, newTicket)) Then newTicket = Nothing
            End If
            _tickets(key) = newTicket
            ' Mirrors the product-id overload: a found ticket is also cached under the product-id
            ' key built from its CompanyCode, its Code and this usage.
            If Not newTicket Is Nothing Then _tickets(GetTicketKeyA(priceCategoryId, newTicket, usage)) = newTicket
        End If
        ' The detail text concatenates the four codes without separators.
        If _tickets(key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ProductNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetTicket", GGBasic.GetCodeFromId(priceCategoryId).Value & GGBasic.GetCodeFromId(productCategoryId).Value & GGBasic.GetCodeFromId(consumerCategoryId).Value & GGBasic.GetCodeFromId(validityCategoryId).Value, "", 0, "")
        Return _tickets(key)
    End Function
    ''' <summary>
    ''' Passes an empty price category id, so the four-id overload skips the price-group search and
    ''' keys the cache without a price prefix.
    ''' </summary>
    Public Shared Function GetTicket(ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As GTicket
        Return GetTicket("", productCategoryId, consumerCategoryId, validityCategoryId)
    End Function

    ''' <summary>
    ''' Key-based form without a price group. The usage is folded into the unit's id here, so it
    ''' reaches GetValidityUnitFromId inside the four-id overload.
    ''' </summary>
    Public Shared Function GetTicket(ByVal ProductTypeKey As GCodeAndCompany, ByVal ConsumerTypeKey As GCodeAndCompany, ByVal UnitKey As GCodeAndCompany, ByVal Usage As Short) As GTicket
        Return GetTicket("", GetIdFromKey(ProductTypeKey), GetIdFromKey(ConsumerTypeKey), GetIdFromKey(UnitKey, Usage))
    End Function
    ''' <summary>
    ''' Same as the key-based form above, but the search runs within the given price group first.
    ''' </summary>
    Public Shared Function GetTicket(ByVal PriceGroupKey As GCodeAndCompany, ByVal ProductTypeKey As GCodeAndCompany, ByVal ConsumerTypeKey As GCodeAndCompany, ByVal UnitKey As GCodeAndCompany, ByVal Usage As Short) As GTicket
        Return GetTicket(GetIdFromKey(PriceGroupKey), GetIdFromKey(ProductTypeKey), GetIdFromKey(ConsumerTypeKey), GetIdFromKey(UnitKey, Usage))
    End Function

    Public Shared Function GetTicket(ByVal productId As String) As GTicket ' Don't change (searches in no price category)
        Return GetTicket("", productId)
    End Function
    ''' <summary>
    ''' Builds a product id from company code, code and usage with FormatId, then searches it
    ''' without a price category.
    ''' </summary>
    Public Shared Function GetTicket(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short) As GTicket
        Return GetTicket(GGBasic.FormatId(CompanyCode, Code, Usage))
    End Function
    ''' <summary>
    ''' GTicketCodeUsage already carries a company code, a code and a usage; GetIdFromKey turns
    ''' these into the product id.
    ''' </summary>
    Public Shared Function GetTicket(ByVal TicketKey As GTicketCodeUsage) As GTicket
        Return GetTicket(GetIdFromKey(TicketKey))
    End Function
    ''' <summary>
    ''' Price-group form of the product-id lookup; both keys become ids before the two-string
    ''' overload runs.
    ''' </summary>
    Public Shared Function GetTicket(ByVal PriceGroupKey As GCodeAndCompany, ByVal TicketKey As GTicketCodeUsage) As GTicket
        Return GetTicket(GetIdFromKey(PriceGroupKey), GetIdFromKey(TicketKey))
    End Function

    ''' <summary>
    ''' Cached lookup of a payment type by its company-code and code id. Most getters below repeat
    ''' the same pattern: an empty-id check, a fill on miss, Nothing cached on failure and an error
    ''' whenever the result is Nothing.
    ''' </summary>
    Public Shared Function GetPaymentType(ByVal paymentTypeId As String) As GPaymentType
        If String.IsNullOrEmpty(paymentTypeId) Then Return Nothing
        If Not (_paymentTypes.ContainsKey(paymentTypeId)) Then
            Dim newPaymentType As New GPaymentType
            ' The finder fills newPaymentType in place and returns whether it found one. On
            ' failure the instance is dropped and Nothing is cached instead.
            If (Not GGlobal.GDI.FindPaymentType(GGBasic.GetCompanyCodeFromId(paymentTypeId), GGBasic.GetCodeFromId(paymentTypeId), newPaymentType)) Then newPaymentType = Nothing
            _paymentTypes(paymentTypeId) = newPaymentType
        End If
        ' The error is also reported for cached misses. Its detail is only the code part of the
        ' id.
        If _paymentTypes(paymentTypeId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.PaymentTypeNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetPaymentType", GGBasic.GetCodeFromId(paymentTypeId).Value, "", 0, "")
        Return _paymentTypes(paymentTypeId)
    End Function
    Public Shared Function GetPaymentType(ByVal CompanyCode As GBString, ByVal Code As GBString) As GPaymentType
        Return GetPaymentType(GGBasic.FormatId(CompanyCode, Code))
    End Function
    ''' <summary>
    ''' Both overloads end in the string-id getter. An item reached through a key, a GBString pair
    ''' or an id therefore shares one cache entry whenever FormatId yields the same string.
    ''' </summary>
    Public Shared Function GetPaymentType(ByVal PaymentTypeKey As GCodeAndCompany) As GPaymentType
        Return GetPaymentType(New GBString(PaymentTypeKey.CompanyCode), New GBString(PaymentTypeKey.Code))
    End Function


    ''' <summary>
    ''' Unlike the other getters, a currency that is not found is replaced by
    ''' GGlobal.GDI.MainCurrency. That substitute is then cached under the requested id.
    ''' </summary>
    Public Shared Function GetCurrency(ByVal currencyId As String) As GCurrency
        If String.IsNullOrEmpty(currencyId) Then Return Nothing
        If Not (_currencies.ContainsKey(currencyId)) Then
            Dim newCurrency As New GCurrency
            ' Once the substitute is cached, later calls with this id return the main currency
            ' without searching again until Reset.
            If (Not GGlobal.GDI.FindCurrency(GGBasic.GetCompanyCodeFromId(currencyId), GGBasic.GetCodeFromId(currencyId), newCurrency)) Then newCurrency = GGlobal.GDI.MainCurrency
            _currencies(currencyId) = newCurrency
        End If
        ' Reached only when MainCurrency is itself Nothing, because a found or substituted
        ' currency is cached otherwise.
        If _currencies(currencyId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CurrencyNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCurrency", GGBasic.GetCodeFromId(currencyId).Value, "", 0, "")
        Return _currencies(currencyId)
    End Function
    Public Shared Function GetCurrency(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCurrency
        Return GetCurrency(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCurrency(ByVal CurrencyKey As GCodeAndCompany) As GCurrency
        Return GetCurrency(New GBString(CurrencyKey.CompanyCode), New GBString(CurrencyKey.Code))
    End Function

    ''' <summary>
    ''' Same cached pattern for contract customers, keyed by the id exactly as given.
    ''' </summary>
    Public Shared Function GetContractCustomer(ByVal b2bCustomerId As String) As GContractCustomer
        If String.IsNullOrEmpty(b2bCustomerId) Then Return Nothing
        If Not (_contractCustomers.ContainsKey(b2bCustomerId)) Then
            Dim newContractCustomer As New GContractCustomer
            If Not GGlobal.GDI.FindContractCustomer(GGBasic.GetCompanyCodeFromId(b2bCustomerId), GGBasic.GetCodeFromId(b2bCustomerId), newContractCustomer) Then newContractCustomer = Nothing
            _contractCustomers(b2bCustomerId) = newContractCustomer
        End If
        If _contractCustomers(b2bCustomerId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ContractCustomerNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetContractCustomer", GGBasic.GetCodeFromId(b2bCustomerId).Value, "", 0, "")
        Return _contractCustomers(b2bCustomerId)
    End Function
    Public Shared Function GetContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString) As GContractCustomer
        Return GetContractCustomer(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetContractCustomer(ByVal ContractCustomerKey As GCodeAndCompany) As GContractCustomer
        Return GetContractCustomer(New GBString(ContractCustomerKey.CompanyCode), New GBString(ContractCustomerKey.Code))
    End Function


    ''' <summary>
    ''' Cached price group lookup. GetTicket does not use this cache; it passes the price category
    ''' straight to the ticket finder.
    ''' </summary>
    Public Shared Function GetPriceGroup(ByVal priceCategoryId As String) As GPriceGroup
        If String.IsNullOrEmpty(priceCategoryId) Then Return Nothing
        If Not (_priceGroups.ContainsKey(priceCategoryId)) Then
            Dim newPriceGroup As New GPriceGroup
            If Not GGlobal.GDI.FindPriceGroup(GGBasic.GetCompanyCodeFromId(priceCategoryId), GGBasic.GetCodeFromId(priceCategoryId), newPriceGroup) Then newPriceGroup = Nothing
            _priceGroups(priceCategoryId) = newPriceGroup
        End If
        If _priceGroups(priceCategoryId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.PriceGroupNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetPriceGroup", GGBasic.GetCodeFromId(priceCategoryId).Value, "", 0, "")
        Return _priceGroups(priceCategoryId)
    End Function
    Public Shared Function GetPriceGroup(ByVal CompanyCode As GBString, ByVal Code As GBString) As GPriceGroup
        Return GetPriceGroup(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetPriceGroup(ByVal PriceGroupKey As GCodeAndCompany) As GPriceGroup
        Return GetPriceGroup(New GBString(PriceGroupKey.CompanyCode), New GBString(PriceGroupKey.Code))
    End Function

    ''' <summary>
    ''' Only the company-code part of the id reaches FindCompany. Ids that differ in their other
    ''' parts therefore become separate cache entries holding the same company.
    ''' </summary>
    Public Shared Function GetCompany(ByVal companyId As String) As GCompany
        If String.IsNullOrEmpty(companyId) Then Return Nothing
        If Not (_companies.ContainsKey(companyId)) Then
            Dim newCompany As New GCompany
            If Not GGlobal.GDI.FindCompany(GGBasic.GetCompanyCodeFromId(companyId), newCompany) Then newCompany = Nothing
            _companies(companyId) = newCompany
        End If
        If _companies(companyId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CompanyNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCompany", GGBasic.GetCodeFromId(companyId).Value, "", 0, "")
        Return _companies(companyId)
    End Function
    ''' <summary>
    ''' Uses Code.Value itself as the id, without FormatId; the string getter then reads the company
    ''' code from it with GetCompanyCodeFromId.
    ''' </summary>
    Public Shared Function GetCompany(ByVal Code As GBString) As GCompany
        Return GetCompany(Code.Value)
    End Function

    ''' <summary>
    ''' Cached product type lookup keyed by product category id; the ticket overloads do not go
    ''' through this cache.
    ''' </summary>
    Public Shared Function GetProductType(ByVal productCategoryId As String) As GProductType
        If String.IsNullOrEmpty(productCategoryId) Then Return Nothing
        If Not (_productTypes.ContainsKey(productCategoryId)) Then
            Dim newProductType As New GProductType
            If Not GGlobal.GDI.FindProductType(GGBasic.GetCompanyCodeFromId(productCategoryId), GGBasic.GetCodeFromId(productCategoryId), newProductType) Then newProductType = Nothing
            _productTypes(productCategoryId) = newProductType
        End If
        If _productTypes(productCategoryId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ProductTypeNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetProductType", GGBasic.GetCodeFromId(productCategoryId).Value, "", 0, "")
        Return _productTypes(productCategoryId)
    End Function
    Public Shared Function GetProductType(ByVal CompanyCode As GBString, ByVal Code As GBString) As GProductType
        Return GetProductType(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetProductType(ByVal productTypeKey As GCodeAndCompany) As GProductType
        Return GetProductType(New GBString(productTypeKey.CompanyCode), New GBString(productTypeKey.Code))
    End Function


    ''' <summary>
    ''' Cached customer type lookup keyed by consumer category id.
    ''' </summary>
    Public Shared Function GetCustomerType(ByVal consumerCategoryId As String) As GCustomerType
        If String.IsNullOrEmpty(consumerCategoryId) Then Return Nothing
        If Not (_customerTypes.ContainsKey(consumerCategoryId)) Then
            Dim newCustomerType As New GCustomerType
            If Not GGlobal.GDI.FindCustomerType(GGBasic.GetCompanyCodeFromId(consumerCategoryId), GGBasic.GetCodeFromId(consumerCategoryId), newCustomerType) Then newCustomerType = Nothing
            _customerTypes(consumerCategoryId) = newCustomerType
        End If
        If _customerTypes(consumerCategoryId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CustomerTypeNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCustomerType", GGBasic.GetCodeFromId(consumerCategoryId).Value, "", 0, "")
        Return _customerTypes(consumerCategoryId)
    End Function
    Public Shared Function GetCustomerType(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCustomerType
        Return GetCustomerType(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCustomerType(ByVal customerTypeKey As GCodeAndCompany) As GCustomerType
        Return GetCustomerType(New GBString(customerTypeKey.CompanyCode), New GBString(customerTypeKey.Code))
    End Function

    ''' <summary>
    ''' Cached unit lookup keyed by validity category id. Only company code and code reach FindUnit,
    ''' so any usage the id carries is ignored by the search but is still part of the cache key.
    ''' </summary>
    Public Shared Function GetUnit(ByVal validityCategoryId As String) As GUnit
        If String.IsNullOrEmpty(validityCategoryId) Then Return Nothing
        If Not (_units.ContainsKey(validityCategoryId)) Then
            Dim newUnit As New GUnit
            If Not GGlobal.GDI.FindUnit(GGBasic.GetCompanyCodeFromId(validityCategoryId), GGBasic.GetCodeFromId(validityCategoryId), newUnit) Then newUnit = Nothing
            _units(validityCategoryId) = newUnit
        End If
        If _units(validityCategoryId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.UnitNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetUnit", GGBasic.GetCodeFromId(validityCategoryId).Value, "", 0, "")
        Return _units(validityCategoryId)
    End Function
    Public Shared Function GetUnit(ByVal CompanyCode As GBString, ByVal Code As GBString) As GUnit
        Return GetUnit(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetUnit(ByVal unitKey As GCodeAndCompany) As GUnit
        Return GetUnit(New GBString(unitKey.CompanyCode), New GBString(unitKey.Code))
    End Function

    ''' <summary>
    ''' Cached cashier lookup keyed by user id.
    ''' </summary>
    Public Shared Function GetCashier(ByVal userId As String) As GCashier
        If String.IsNullOrEmpty(userId) Then Return Nothing
        If Not (_cashiers.ContainsKey(userId)) Then
            Dim newCashier As New GCashier
            If Not GGlobal.GDI.FindCashier(GGBasic.GetCompanyCodeFromId(userId), GGBasic.GetCodeFromId(userId), newCashier) Then newCashier = Nothing
            _cashiers(userId) = newCashier
        End If
        If _cashiers(userId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CashierNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCashier", GGBasic.GetCodeFromId(userId).Value, "", 0, "")
        Return _cashiers(userId)
    End Function
    Public Shared Function GetCashier(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCashier
        Return GetCashier(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCashier(ByVal cashierKey As GCodeAndCompany) As GCashier
        Return GetCashier(New GBString(cashierKey.CompanyCode), New GBString(cashierKey.Code))
    End Function

    ''' <summary>
    ''' Cached lookup keyed by attribute id and reported with MoreInfoNotFound when missing.
    ''' </summary>
    Public Shared Function GetMoreInfo(ByVal attributeId As String) As GMoreInfo
        If String.IsNullOrEmpty(attributeId) Then Return Nothing
        If Not (_moreInfos.ContainsKey(attributeId)) Then
            Dim newMoreInfo As New GMoreInfo
            If (Not GGlobal.GDI.FindMoreInfo(GGBasic.GetCompanyCodeFromId(attributeId), GGBasic.GetCodeFromId(attributeId), newMoreInfo)) Then newMoreInfo = Nothing
            _moreInfos(attributeId) = newMoreInfo
        End If
        If _moreInfos(attributeId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.MoreInfoNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetMoreInfo", GGBasic.GetCodeFromId(attributeId).Value, "", 0, "")
        Return _moreInfos(attributeId)
    End Function
    Public Shared Function GetMoreInfo(ByVal CompanyCode As GBString, ByVal Code As GBString) As GMoreInfo
        Return GetMoreInfo(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetMoreInfo(ByVal MoreInfoKey As GCodeAndCompany) As GMoreInfo
        Return GetMoreInfo(New GBString(MoreInfoKey.CompanyCode), New GBString(MoreInfoKey.Code))
    End Function

    ''' <summary>
    ''' Cached lookup keyed by medium id and reported with SupportNotFound when missing.
    ''' </summary>
    Public Shared Function GetSupport(ByVal mediumId As String) As GSupport
        If String.IsNullOrEmpty(mediumId) Then Return Nothing
        If Not (_supports.ContainsKey(mediumId)) Then
            Dim newSupport As New GSupport
            If (Not GGlobal.GDI.FindSupport(GGBasic.GetCompanyCodeFromId(mediumId), GGBasic.GetCodeFromId(mediumId), newSupport)) Then newSupport = Nothing
            _supports(mediumId) = newSupport
        End If
        If _supports(mediumId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.SupportNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetSupport", GGBasic.GetCodeFromId(mediumId).Value, "", 0, "")
        Return _supports(mediumId)
    End Function
    Public Shared Function GetSupport(ByVal CompanyCode As GBString, ByVal Code As GBString) As GSupport
        Return GetSupport(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetSupport(ByVal supportKey As GCodeAndCompany) As GSupport
        Return GetSupport(New GBString(supportKey.CompanyCode), New GBString(supportKey.Code))
    End Function

    ''' <summary>
    ''' Cached cash desk model lookup keyed by sale profile id.
    ''' </summary>
    Public Shared Function GetCashDeskModel(ByVal saleProfileId As String) As GCashDeskModel
        If String.IsNullOrEmpty(saleProfileId) Then Return Nothing
        If Not (_cashDeskModels.ContainsKey(saleProfileId)) Then
            Dim newCashDeskModel As New GCashDeskModel
            If Not GGlobal.GDI.FindCashDeskModel(GGBasic.GetCompanyCodeFromId(saleProfileId), GGBasic.GetCodeFromId(saleProfileId), newCashDeskModel) Then newCashDeskModel = Nothing
            _cashDeskModels(saleProfileId) = newCashDeskModel
        End If
        If _cashDeskModels(saleProfileId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CashDeskModelNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCashDeskModel", GGBasic.GetCodeFromId(saleProfileId).Value, "", 0, "")
        Return _cashDeskModels(saleProfileId)
    End Function
    Public Shared Function GetCashDeskModel(ByVal CompanyCode As GBString, ByVal Code As GBString) As GCashDeskModel
        Return GetCashDeskModel(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetCashDeskModel(ByVal CashDeskModelKey As GCodeAndCompany) As GCashDeskModel
        Return GetCashDeskModel(New GBString(CashDeskModelKey.CompanyCode), New GBString(CashDeskModelKey.Code))
    End Function

    ''' <summary>
    ''' Cached cash desk lookup. It is separate from the central cash desk kept by GetCentral, even
    ''' if both describe the same desk.
    ''' </summary>
    Public Shared Function GetCashDesk(ByVal cashDeskId As String) As GCashDesk
        If String.IsNullOrEmpty(cashDeskId) Then Return Nothing
        If Not _cashDesks.ContainsKey(cashDeskId) Then
            Dim newCashDesk As New GCashDesk
            If (Not GGlobal.GDI.FindCashDesk(GGBasic.GetCompanyCodeFromId(cashDeskId), GGBasic.GetCodeFromId(cashDeskId), newCashDesk)) Then newCashDesk = Nothing
            _cashDesks(cashDeskId) = newCashDesk
        End If
        If _cashDesks(cashDeskId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CashDeskNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCashDesk", GGBasic.GetCodeFromId(cashDeskId).Value, "", 0, "")
        Return _cashDesks(cashDeskId)
    End Function
    Public Shared Function GetCashDesk(ByVal companyCode As GBString, ByVal code As GBString) As GCashDesk
        Return GetCashDesk(GGBasic.FormatId(companyCode, code))
    End Function
    Public Shared Function GetCashDesk(ByVal cashDeskKey As GCodeAndCompany) As GCashDesk
        Return GetCashDesk(New GBString(cashDeskKey.CompanyCode), New GBString(cashDeskKey.Code))
    End Function

    ''' <summary>
    ''' Returns the central cash desk of a company. It reloads only when nothing is cached or the
    ''' cached desk's CompanyCode differs from the one asked for.
    ''' </summary>
    Public Shared Function GetCentral(ByVal companyCode As String) As GCashDesk
        If _central Is Nothing OrElse _central.CompanyCode.Value <> companyCode Then
            Dim newCashDesk As New GCashDesk
            ' If FindCentral fails, _central is left unchanged. The value cached before, or
            ' Nothing, is returned, and no error is reported.
            If GGlobal.GDI.FindCentral(New GBString(companyCode), newCashDesk) Then _central = newCashDesk
        End If
        Return _central
    End Function
    ''' <summary>
    ''' Calendars are keyed by company code, code and calendar type, so one code can hold one
    ''' calendar per type. There is no empty-code check, so empty codes are searched and cached like
    ''' any other.
    ''' </summary>
    Public Shared Function GetCalendar(CompanyCode As GBString, Code As GBString, Type As GDeclaration.ECalendarType) As GCalendar
        ' Type.ToString gives the enum member's name, not its number. Renaming an ECalendarType
        ' member therefore changes the keys built here.
        Dim key As String = CompanyCode.Value & "-" & Code.Value & "-" & Type.ToString
        If Not (_calendars.ContainsKey(key)) Then
            Dim newCalendar As New GCalendar
            If (Not GGlobal.GDI.FindCalendar(CompanyCode, Code, Type, newCalendar)) Then newCalendar = Nothing
            _calendars(key) = newCalendar
        End If
        If _calendars(key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.CalendarNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetCalendar", Code.Value, "", 0, "")
        Return _calendars(key)
    End Function

    ''' <summary>
    ''' Printing formats are keyed by company code and code joined with a dash here, not through
    ''' FormatId, and there is no empty-code check.
    ''' </summary>
    Public Shared Function GetPrintingFormat(ByVal CompanyCode As GBString, ByVal Code As GBString) As GPrintingFormat
        Dim key As String = CompanyCode.Value & "-" & Code.Value
        If Not (_printingFormats.ContainsKey(key)) Then
            Dim newPrintingFormat As New GPrintingFormat
            If (Not GGlobal.GDI.FindPrintingFormat(CompanyCode, Code, newPrintingFormat)) Then newPrintingFormat = Nothing
            _printingFormats(key) = newPrintingFormat
        End If
        If _printingFormats(key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.PrintingFormatNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetPrintingFormat", Code.Value, "", 0, "")
        Return _printingFormats(key)
    End Function
    Public Shared Function GetPrintingFormat(ByVal printingFormatKey As GCodeAndCompany) As GPrintingFormat
        Return GetPrintingFormat(New GBString(printingFormatKey.CompanyCode), New GBString(printingFormatKey.Code))
    End Function

    ''' <summary>
    ''' Validities are keyed by company code, code and usage. Example: "C", "V" and usage 2 give
    ''' "C-V-2", so each usage of one code is a separate entry.
    ''' </summary>
    Public Shared Function GetValidity(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Integer) As GValidity
        Dim key As String = CompanyCode.Value & "-" & Code.Value & "-" & Usage
        If Not _validities.ContainsKey(key) Then
            Dim newValidity As New GValidity
            If (Not GGlobal.GDI.FindValidity(CompanyCode, Code, Usage, newValidity)) Then newValidity = Nothing
            _validities(key) = newValidity
        End If
        If _validities(key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ValidityNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetValidity", Code.Value & Usage.ToString, "", 0, "")
        Return _validities(key)
    End Function

    ''' <summary>
    ''' A group may be addressed by a plain id or by a parent-child id. The parent-child form
    ''' supplies the parent code and uses the child code as the group code.
    ''' </summary>
    Public Shared Function GetGroup(ByVal groupId As String) As GGroup
        If String.IsNullOrEmpty(groupId) Then Return Nothing
        If Not (_groups.ContainsKey(groupId)) Then
            ' Nothing is stored first, so the entry exists for the check below even when both
            ' searches fail.
            _groups(groupId) = Nothing
            Dim companyCode As New GBString
            Dim code As New GBString
            Dim parentCode As New GBString
            ' For a plain id, parentCode stays a new empty GBString, and FindGroup receives that.
            If GGBasic.IsParentChildId(groupId) Then
                companyCode = GGBasic.GetParentCompanyCodeFromId(groupId)
                code = GGBasic.GetChildCodeFromId(groupId)
                parentCode = GGBasic.GetParentCodeFromId(groupId)
            Else
                companyCode = GGBasic.GetCompanyCodeFromId(groupId)
                code = GGBasic.GetCodeFromId(groupId)
            End If
            Dim newGroup As New GGroup
            ' The direct search uses the parent code; only when it fails does the broader scan
            ' below run.
            If GGlobal.GDI.FindGroup(companyCode, parentCode, code, newGroup) Then
                _groups(groupId) = newGroup
            Else
                ' Fallback: scans every product group of the company and takes the first whose
                ' company code and code match, without comparing the parent code.
                Dim allProductGroups As New List(Of GGroup)
                If GGlobal.GDI.FindAllProductGroups(companyCode, allProductGroups) Then
                    For Each pg In allProductGroups
                        If pg.CompanyCode.Value = companyCode.Value AndAlso pg.Code.Value = code.Value Then
                            _groups(groupId) = pg
                            Exit For
                        End If
                    Next
                End If
            End If
        End If
        ' The detail uses GetCodeFromId even for parent-child ids.
        If _groups(groupId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.GroupNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetGroup", GGBasic.GetCodeFromId(groupId).Value, "", 0, "")
        Return _groups(groupId)
    End Function
    ''' <summary>
    ''' Builds a parent-child id whose parent is the group type code from GetGroupTypeCode and whose
    ''' child is the given code, so GetGroup takes the parent-child branch.
    ''' </summary>
    Public Shared Function GetGroup(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal GroupType As GDeclaration.EGroupTypeCode) As GGroup
        Return GetGroup(GGBasic.FormatId(CompanyCode, GGlobal.GDI.GetGroupTypeCode(GroupType), CompanyCode, Code))
    End Function

    ''' <summary>
    ''' Cached lookup of an info list itself; its items are cached separately by the two methods
    ''' below.
    ''' </summary>
    Public Shared Function GetInfoList(ByVal infoListId As String) As GInfoList
        If String.IsNullOrEmpty(infoListId) Then Return Nothing
        If Not _infoLists.ContainsKey(infoListId) Then
            Dim newInfoList As New GInfoList
            If Not GGlobal.GDI.FindInfoList(GGBasic.GetCompanyCodeFromId(infoListId), GGBasic.GetCodeFromId(infoListId), newInfoList) Then newInfoList = Nothing
            _infoLists(infoListId) = newInfoList
        End If
        If _infoLists(infoListId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.InfoListNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetInfoList", GGBasic.GetCodeFromId(infoListId).Value, "", 0, "")
        Return _infoLists(infoListId)
    End Function
    Public Shared Function GetInfoList(ByVal CompanyCode As GBString, ByVal Code As GBString) As GInfoList
        Return GetInfoList(GGBasic.FormatId(CompanyCode, Code))
    End Function

    ''' <summary>
    ''' Caches the whole item list per info list. If FindInfoListItems fails, Nothing is cached, so
    ''' an empty list is returned only when the finder succeeds and finds no items.
    ''' </summary>
    Public Shared Function GetInfoListItems(ByVal infoListId As String) As List(Of GInfoListItem)
        If String.IsNullOrEmpty(infoListId) Then Return Nothing
        If Not _infoListItems.ContainsKey(infoListId) Then
            Dim newInfoListItems As New List(Of GInfoListItem)
            If Not GGlobal.GDI.FindInfoListItems(GGBasic.GetCompanyCodeFromId(infoListId), GGBasic.GetCodeFromId(infoListId), newInfoListItems) Then newInfoListItems = Nothing
            _infoListItems(infoListId) = newInfoListItems
        End If
        If _infoListItems(infoListId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.InfoListItemsNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetInfoListItems", GGBasic.GetCodeFromId(infoListId).Value, "", 0, "")
        Return _infoListItems(infoListId)
    End Function
    Public Shared Function GetInfoListItems(ByVal InfoListCompanyCode As GBString, ByVal InfoListCode As GBString) As List(Of GInfoListItem)
        Return GetInfoListItems(GGBasic.FormatId(InfoListCompanyCode, InfoListCode))
    End Function
    Public Shared Function GetInfoListItems(ByVal InfoListKey As GCodeAndCompany) As List(Of GInfoListItem)
        Return GetInfoListItems(New GBString(InfoListKey.CompanyCode), New GBString(InfoListKey.Code))
    End Function

    ''' <summary>
    ''' Single-item lookup. The id must be a parent-child id with the info list as parent and the
    ''' item as child; any other id returns Nothing without an error.
    ''' </summary>
    Public Shared Function GetInfoListItem(ByVal infoListItemId As String) As GInfoListItem
        If String.IsNullOrEmpty(infoListItemId) OrElse Not GGBasic.IsParentChildId(infoListItemId) Then Return Nothing
        If Not _infoItems.ContainsKey(infoListItemId) Then
            Dim newInfoItem As New GInfoListItem
            ' Passes the parent company code, the parent code and the child code. The child's
            ' company code in the id is not used by the search but stays in the cache key.
            If Not GGlobal.GDI.FindInfoListItem(GGBasic.GetParentCompanyCodeFromId(infoListItemId), GGBasic.GetParentCodeFromId(infoListItemId), GGBasic.GetChildCodeFromId(infoListItemId), newInfoItem) Then newInfoItem = Nothing
            _infoItems(infoListItemId) = newInfoItem
        End If
        ' The detail is the child code, which identifies the item rather than its list.
        If _infoItems(infoListItemId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.InfoListItemNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetInfoListItem", GGBasic.GetChildCodeFromId(infoListItemId).Value, "", 0, "")
        Return _infoItems(infoListItemId)
    End Function
    Public Shared Function GetInfoListItem(ByVal infoListCompanyCode As GBString, ByVal infoListCode As GBString, ByVal infoListItemCompanyCode As GBString, ByVal infoListItemCode As GBString) As GInfoListItem
        Return GetInfoListItem(GGBasic.FormatId(infoListCompanyCode, infoListCode, infoListItemCompanyCode, infoListItemCode))
    End Function

    ''' <summary>
    ''' Action pads are loaded by GActionPad.Find on the new instance rather than through
    ''' GGlobal.GDI, using plain string company code and code.
    ''' </summary>
    Public Shared Function GetActionPad(ByVal actionPadId As String) As GActionPad
        If String.IsNullOrEmpty(actionPadId) Then Return Nothing
        If Not _actionPads.ContainsKey(actionPadId) Then
            Dim newActionPad As New GActionPad
            If Not newActionPad.Find(GGBasic.GetCompanyCodeFromId(actionPadId).Value, GGBasic.GetCodeFromId(actionPadId).Value) Then newActionPad = Nothing
            _actionPads(actionPadId) = newActionPad
        End If
        If _actionPads(actionPadId) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.ActionPadNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetActionPad", GGBasic.GetCodeFromId(actionPadId).Value, "", 0, "")
        Return _actionPads(actionPadId)
    End Function
    Public Shared Function GetActionPad(ByVal CompanyCode As GBString, ByVal Code As GBString) As GActionPad
        Return GetActionPad(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetActionPad(ByVal productTypeKey As GCodeAndCompany) As GActionPad
        Return GetActionPad(New GBString(productTypeKey.CompanyCode), New GBString(productTypeKey.Code))
    End Function

    ''' <summary>
    ''' Data presentations are loaded by GDataPresentation.Find per company and data type. There is
    ''' no empty-company check.
    ''' </summary>
    Public Shared Function GetDataPresentation(ByVal companyCode As String, ByVal dataType As GDeclaration.EDataType) As GDataPresentation
        ' Example: company "C" and a data type whose value is 2 give "C-2"; the number is used, so
        ' renaming a member keeps the key.
        Dim Key As String = companyCode & "-" & CInt(dataType)
        If Not _dataPresentation.ContainsKey(Key) Then
            Dim newDataPresentation As New GDataPresentation
            If Not newDataPresentation.Find(companyCode, dataType) Then newDataPresentation = Nothing
            _dataPresentation(Key) = newDataPresentation
        End If
        If _dataPresentation(Key) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.DataPresentationNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetDataPresentation", dataType.ToString, "", 0, "")
        Return _dataPresentation(Key)
    End Function
    ''' <summary>
    ''' Clears only the data presentation cache and leaves every other cache and _central untouched;
    ''' Reset clears this cache too.
    ''' </summary>
    Public Shared Sub ResetDataPresentation()
        _dataPresentation = New Dictionary(Of String, GDataPresentation)
    End Sub

    ''' <summary>
    ''' Cached tax lookup keyed by tax id, following the same pattern as the payment type getter.
    ''' </summary>
    Public Shared Function GetTax(id As String) As GTax
        If String.IsNullOrEmpty(id) Then Return Nothing
        If Not (_taxes.ContainsKey(id)) Then
            Dim newTax As New GTax
            If (Not GGlobal.GDI.FindTax(GGBasic.GetCompanyCodeFromId(id), GGBasic.GetCodeFromId(id), newTax)) Then newTax = Nothing
            _taxes(id) = newTax
        End If
        If _taxes(id) Is Nothing Then GBasicGBGlobal_definst.GB.Error.InitWithString(GGlobal.MMessage.FindMessage(81, Error_Renamed.TaxNotFound), GBasic.GDeclaration.EErrorLevel.Critical, "GDataProxy", "GetTax", GGBasic.GetCodeFromId(id).Value, "", 0, "")
        Return _taxes(id)
    End Function
    Public Shared Function GetTax(CompanyCode As GBString, Code As GBString) As GTax
        Return GetTax(GGBasic.FormatId(CompanyCode, Code))
    End Function
    Public Shared Function GetTax(key As GCodeAndCompany) As GTax
        Return GetTax(New GBString(key.CompanyCode), New GBString(key.Code))
    End Function


    ''' <summary>
    ''' Drops every cache, including the cached misses and _central, so the next calls reload from
    ''' the finders. Apart from ResetDataPresentation, cache entries are never removed any other
    ''' way.
    ''' </summary>
    Public Shared Sub Reset()
        _currencies = New Dictionary(Of String, GCurrency)
        _paymentTypes = New Dictionary(Of String, GPaymentType)
        _contractCustomers = New Dictionary(Of String, GContractCustomer)
        _priceGroups = New Dictionary(Of String, GPriceGroup)
        _companies = New Dictionary(Of String, GCompany)
        _productTypes = New Dictionary(Of String, GProductType)
        _customerTypes = New Dictionary(Of String, GCustomerType)
        _units = New Dictionary(Of String, GUnit)
        _moreInfos = New Dictionary(Of String, GMoreInfo)
        _supports = New Dictionary(Of String, GSupport)
        _cashDeskModels = New Dictionary(Of String, GCashDeskModel)
        _tickets = New Dictionary(Of String, GTicket)
        _calendars = New Dictionary(Of String, GCalendar)
        _printingFormats = New Dictionary(Of String, GPrintingFormat)
        _cashiers = New Dictionary(Of String, GCashier)
        _validities = New Dictionary(Of String, GValidity)
        _groups = New Dictionary(Of String, GGroup)
        _infoLists = New Dictionary(Of String, GInfoList)
        _infoListItems = New Dictionary(Of String, List(Of GInfoListItem))
        _infoItems = New Dictionary(Of String, GInfoListItem)
        _actionPads = New Dictionary(Of String, GActionPad)
        _dataPresentation = New Dictionary(Of String, GDataPresentation)
        _taxes = New Dictionary(Of String, GTax)
        _cashDesks = New Dictionary(Of String, GCashDesk)
        _central = Nothing
    End Sub

    ''' <summary>
    ''' Builds a company-code and code id from a key; the two overloads below add a usage.
    ''' </summary>
    Private Shared Function GetIdFromKey(ByVal key As GCodeAndCompany) As String
        Return GGBasic.FormatId(New GBString(key.CompanyCode), New GBString(key.Code))
    End Function
    Private Shared Function GetIdFromKey(ByVal key As GTicketCodeUsage) As String
        Return GGBasic.FormatId(New GBString(key.CompanyCode), New GBString(key.Code), key.Usage)
    End Function
    ''' <summary>
    ''' Used for unit keys, so the usage becomes part of the validity category id that GetTicket
    ''' later splits again.
    ''' </summary>
    Private Shared Function GetIdFromKey(ByVal key As GCodeAndCompany, ByVal Usage As Short) As String
        Return GGBasic.FormatId(New GBString(key.CompanyCode), New GBString(key.Code), Usage)
    End Function
    ''' <summary>
    ''' The GCodeAndCompany constructor is called with the code first and the company code second.
    ''' </summary>
    Private Shared Function GetKeyFromId(ByVal Id As String) As GCodeAndCompany
        Return New GCodeAndCompany(GGBasic.GetCodeFromId(Id).Value, GGBasic.GetCompanyCodeFromId(Id).Value)
    End Function
    ''' <summary>
    ''' Rebuilds the category-based key from a loaded ticket's product type, customer type and unit
    ''' fields. It appends the usage to the unit id, as a validity category id would carry it.
    ''' </summary>
    Private Shared Function GetTicketKeyB(ByVal priceCategoryId As String, ByVal Ticket As GTicket, ByVal Usage As Short) As String
        Return GetTicketKeyB(priceCategoryId, GGBasic.FormatId(Ticket.ProductType_CompanyCode, Ticket.ProductType_Code), GGBasic.FormatId(Ticket.CustomerType_CompanyCode, Ticket.CustomerType_Code), GGBasic.FormatId(Ticket.Unit_CompanyCode, Ticket.Unit_Code, Usage))
    End Function
    Private Shared Function GetTicketKeyB(ByVal priceCategoryId As String, ByVal productCategoryId As String, ByVal consumerCategoryId As String, ByVal validityCategoryId As String) As String
        ' The parts are joined with "##", and the price category, when present, is added in front
        ' the same way.
        Dim key As String = productCategoryId & "##" & consumerCategoryId & "##" & validityCategoryId
        If Not String.IsNullOrEmpty(priceCategoryId) Then key = priceCategoryId & "##" & key
        Return key
    End Function
    Private Shared Function GetTicketKeyA(ByVal priceCategoryId As String, ByVal productId As String) As String
        ' IIf returns Object, hence ToString. Both branches are always evaluated, which here costs
        ' only one concatenation.
        Return IIf(String.IsNullOrEmpty(priceCategoryId), productId, priceCategoryId & "##" & productId).ToString
    End Function
    ''' <summary>
    ''' Rebuilds the product-id key from a loaded ticket's CompanyCode, its Code and the given
    ''' usage.
    ''' </summary>
    Private Shared Function GetTicketKeyA(ByVal priceCategoryId As String, ByVal Ticket As GTicket, ByVal Usage As Short) As String
        Return GetTicketKeyA(priceCategoryId, GGBasic.FormatId(Ticket.CompanyCode, Ticket.Code, Usage))
    End Function
End Class
