Imports GBasic
Imports GBasic.GDeclaration
Imports GDevice
Imports GSafe
Imports System.Reflection

Public Class GGData

#Region "Error messages"
    ''' <summary>
    ''' Error numbers for the resetting-password checks: ControlResettingPassword passes 0
    ''' (EFalseResettingPassword) and UpdateResettingPassword passes 1 (EFalseUpdatePassword) to
    ''' Error.Init.
    ''' </summary>
    Private Enum ELabel As Integer
        EFalseResettingPassword = 0
        EFalseUpdatePassword
    End Enum
#End Region

    ''' <summary>
    ''' Message numbers for the system cash desk types. Each value also matches the leading digit of
    ''' the code AddAllCashDeskTypes stores, for example ECNCCDTInterCentral = 2 goes with "2-INT".
    ''' </summary>
    Private Enum ECNCCashDeskType
        ECNCCDTCentral = 0
        ECNCCDTAuxCentral = 1
        ECNCCDTInterCentral = 2
        ECNCCDTAuxInterCentral = 3
        ECNCCDTCashDesk = 4
        ECNCCDTSlotMachine = 5
    End Enum

    ''' <summary>
    ''' Message domain that AddAllCashDeskTypes passes to MMessage.FindMessage, together with an
    ''' ECNCCashDeskType value, to get each cash desk type label in the current language.
    ''' </summary>
    Private MyDomainCashDeskType As EGDDomain = EGDDomain.ECNCCashDeskTypeLabel

    ''' <summary>
    ''' Set in the constructor to the same GMMessage object that is stored in GGlobal.MMessage, so
    ''' both names reach one message table, loaded later by Init.
    ''' </summary>
    Public MMessage As GBasic.GMMessage
    ''' <summary>
    ''' Init sets this to the error object of GBasic, so errors reported there are read here.
    ''' </summary>
    Public [Error] As GError
    ''' <summary>
    ''' Filled by GMConfig.Find during Init; its main currency keys choose MainCurrency and
    ''' EuroCurrency, and the setup routine near the end of the class updates its EndDate.
    ''' </summary>
    Public GDConfig As New GConfig
    ''' <summary>
    ''' Price group code used when no specific price group applies: FindTicket searches it, and the
    ''' ...InPG methods fall back to it when the requested price group holds no matching ticket.
    ''' </summary>
    Public ReservedPriceGroup As New GBString("GESKI")
    Public ReservedPeriodType As New GBString("GESKI")
    Public UndefinedSupport As New GBString("INDEF")
    ''' <summary>
    ''' Data source name read from the Database/GData key of GData.ini during Init; ConnectDB opens
    ''' MDB with it, so it must be set before any reconnect.
    ''' </summary>
    Public DSN As String
    ''' <summary>
    ''' Filled by InitGSharedPath from GBasicCS.GG7 and, when it differs, replaced by the path of
    ''' the current cash desk's site profile.
    ''' </summary>
    Public GSharedPath As String

    ''' <summary>
    ''' Driver type of the open connection, used to format SQL literals such as the date in
    ''' UpdateDate.
    ''' </summary>
    Public ReadOnly Property BaseType As EDBDriverType
        Get
            ' With no connection the getter returns nothing, so the caller receives the default
            ' value of EDBDriverType.
            If Not MDB Is Nothing Then
                Return MDB.BaseType
            End If
        End Get
    End Property

    ''' <summary>
    ''' Starts a transaction on the current MDB. ConnectDB replaces MDB with a new object, so a
    ''' transaction must begin and end on the same connection and must not span a reconnect.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    ''' <summary>
    ''' Ends the transaction begun by BeginTransaction, passing result straight to
    ''' MDB.EndTransaction.
    ''' </summary>
    Public Function EndTransaction(ByVal result As Boolean) As Boolean
        Return MDB.EndTransaction(result)
    End Function

    ''' <summary>
    ''' Saves a new last update date both in GDI.LastUpdateDate and in the GESKI table, and returns
    ''' the success of the UPDATE.
    ''' </summary>
    Public Function UpdateDate(ByVal d As Date) As Boolean
        Dim sSQL As String
        ' Rebuilding the value from year to second drops any fractional seconds, so 10:15:30.750
        ' is stored as 10:15:30.
        d = New DateTime(d.Year, d.Month, d.Day, d.Hour, d.Minute, d.Second)
        GDI.LastUpdateDate = New GBDate(d)
        ' The UPDATE has no WHERE clause, so every row of GESKI gets the same date, formatted for
        ' the driver type of MDB.
        sSQL = "Update GESKI SET LastUpdateDate=" & GDI.LastUpdateDate.DateTimeVBtoSQL(MDB.BaseType)
        ' The result is the success of the query only; GDI.LastUpdateDate keeps the new value even
        ' if the query fails.
        UpdateDate = MDB.ExecuteQuery(sSQL)
    End Function

    ''' <summary>
    ''' Runs a query on MDB, returning the result set in result and the row count in Nbr, which
    ''' InitNumberOfCompany uses as the company count. The caller closes result.
    ''' </summary>
    Public Function ExecuteQueryWithResult(ByVal query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean
        ExecuteQueryWithResult = MDB.ExecuteQueryWithResult(query, result, Nbr)
    End Function

    ''' <summary>
    ''' Same as ExecuteQueryWithResult without returning a row count.
    ''' </summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal query As String, ByRef result As GMDBResultSet) As Boolean
        ExecuteQueryWithResultNoNbr = MDB.ExecuteQueryWithResultNoNbr(query, result)
    End Function

    ''
    ''
    ''
    Public NumberOfCompany As Int16

    ''' <summary>
    ''' Default company code. It is created empty in the constructor, set by InitNumberOfCompany
    ''' when exactly one company exists, or set by the first FindCompany call made while it is
    ''' empty, and read by the Obsolete overloads that take no company.
    ''' </summary>
    Public CompanyCode As GBString
    ''' <summary>
    ''' Loaded by Init from GESKI.LastUpdateDate, or set to the current time when that column is
    ''' null.
    ''' </summary>
    Public LastUpdateDate As GBDate

    ''
    '' Init All DB Components
    ''
    Public GDCB As GAbstractGDCComponent
    ''' <summary>
    ''' Like GDCB above, these component fields stay Nothing unless InitGDCComponents loads the
    ''' assembly and the component reports IsAllowed; every caller must test for Nothing.
    ''' </summary>
    Public GDCBedDay As GAbstractGDCComponent
    Public GDCReservation As GAbstractGDCComponent
    Public GDCComm As GAbstractGDCComponent
    Public GDCRide As GAbstractGDCComponent

    '----------------------- CompanyCode
    Public CompanyToEdit As GBString

    '----------------------- Username
    Public UserToEdit As GBString

    '----------------------- ContractcustomerCode
    Public ContractCustomerToEdit As GBString

    '----------------------- CashDeskCode
    Public CashDeskToEdit As GBString

    '----------------------- CashDeskModelCode
    Public CashDeskModelToEdit As GBString

    ''
    '' TicketCode
    ''
    Public TicketToEdit As GTicket
    ''' <summary>
    ''' Together with TicketToEdit, holds the ticket objects that callers fill and read; both are
    ''' created empty in the constructor, so they are never Nothing before first use.
    ''' </summary>
    Public MainTicketToEdit As GTicket
    ''' <summary>
    ''' Usage and sale quantity of the ticket in TicketToEdit; AddAllRefInfos registers the matching
    ''' UseTicket and SaleQuantity codes as numbers.
    ''' </summary>
    Public UseTicketToEdit As Short
    Public QuantitySaleToEdit As Short
    ''' <summary>
    ''' Counters that callers keep next to TicketToEdit; the RefInfo codes NumTicket,
    ''' NumControlTicket and NumMainControlTicket go with them.
    ''' </summary>
    Public NumTicketToEdit As Integer
    Public NumControlTicketToEdit As Integer
    Public NumMainControlTicketToEdit As Integer

    '' StartValidityDate
    Public StartValidityDateToEdit As GBDate

    '' StopValidityDate
    Public StopValidityDateToEdit As GBDate

    '' AccountingDate
    Public AccountingDateToEdit As GBDate

    ''
    '' PaymentTypesToEdit
    ''
    Public PaymentTypesToEdit As New GCollectionString

    ''
    '' Link Ticket codes
    ''
    Public LinkTicketCodesToEdit As New List(Of LinkTicketInfo)
    ''' <summary>
    ''' Counters kept next to LinkTicketCodesToEdit by the callers that fill it.
    ''' </summary>
    Public NumLinkTicketCodeToEdit As Int16
    Public NumLinkTicketLabelToEdit As Int16

    '' PriceEurotoEdit
    Public PriceToEdit As Double
    ''' <summary>
    ''' The price kept as text here, beside the numeric PriceToEdit.
    ''' </summary>
    Public PriceEUROToEdit As String
    ''' <summary>
    ''' Unit price and tax rate of the current line; AddAllRefInfos registers the unit price codes
    ''' with and without tax and the ticket tax rate code.
    ''' </summary>
    Public UnitPrice As Double
    Public TaxRate As Double
    ''' <summary>
    ''' Entry counts kept next to PaymentTypesToEdit and PaymentAmountsToEdit.
    ''' </summary>
    Public NumPaymentTypeToEdit As Int16
    Public NumPaymentAmountToEdit As Int16

    ''
    '' PaymentAmountsToEdit
    ''
    Public PaymentAmountsToEdit As New GCollectionString
    ''' <summary>
    ''' Amounts per payment in the payment currency, kept alongside PaymentAmountsToEdit.
    ''' </summary>
    Public PaymentCurrencyAmountsToEdit As New GCollectionString

    ''
    '' TaxtoEdit
    ''
    Public TaxAmountToEdit As String

    ''
    '' Price Group
    ''
    Public PriceGroupToEdit As GBString

    '' Voucher
    Public VoucherToEdit As GBString

    ''
    '' Photo
    ''
    Public PathPhotoToEdit As String

    ''
    '' Tickets with taxes
    ''
    Public NumTicketWithTVAToEdit As Integer
    ''' <summary>
    ''' Each Num... counter goes with the collection of the same name below it, which holds the
    ''' entries for tickets with tax.
    ''' </summary>
    Public NumQuantityWithTVAToEdit As Integer
    Public NumAmountWithTVAToEdit As Integer
    Public NumAmountEUROWithTVAToEdit As Integer
    ''' <summary>
    ''' Ticket, quantity and amount lists for tickets with tax; quantities are integers, the other
    ''' values are kept as strings.
    ''' </summary>
    Public TicketWithTVAsToEdit As New GBasic.GCollectionString
    Public QuantityWithTVAsToEdit As New GBasic.GCollectionInteger
    Public AmountWithTVAsToEdit As New GBasic.GCollectionString
    Public AmountEUROWithTVAsToEdit As New GBasic.GCollectionString

    ''
    '' Tickets without taxes
    ''
    Public NumTicketWithoutTVAToEdit As Integer
    ''' <summary>
    ''' Counters for the lists of tickets without tax below; they follow the same pattern as the
    ''' lists with tax.
    ''' </summary>
    Public NumQuantityWithoutTVAToEdit As Integer
    Public NumAmountWithoutTVAToEdit As Integer
    Public NumAmountEUROWithoutTVAToEdit As Integer
    ''' <summary>
    ''' Lists for tickets without tax, laid out like the lists with tax above.
    ''' </summary>
    Public TicketWithoutTVAsToEdit As New GBasic.GCollectionString
    Public QuantityWithoutTVAsToEdit As New GBasic.GCollectionInteger
    Public AmountWithoutTVAsToEdit As New GBasic.GCollectionString
    Public AmountEUROWithoutTVAsToEdit As New GBasic.GCollectionString

    ''
    '' Tax Rates
    ''
    Public NumTaxRateToEdit As Integer
    ''' <summary>
    ''' Tax rates as strings; NumTaxRateToEdit is kept next to it.
    ''' </summary>
    Public TaxRatesToEdit As New GBasic.GCollectionString

    ''
    '' Sub-total by tax rate
    ''
    Public NumSubTotalTaxAmountToEdit As Integer
    ''' <summary>
    ''' Sub-totals of tax per rate, in the main currency and in euro, each with its own counter.
    ''' </summary>
    Public SubTotalTaxAmountsToEdit As New GBasic.GCollectionString
    Public NumSubTotalTaxAmountEUROToEdit As Integer
    Public SubTotalTaxAmountEUROsToEdit As New GBasic.GCollectionString

    ''
    '' Client information
    ''   
    Friend ClientNameToEdit As GBasic.GBString
    ''' <summary>
    ''' Friend, so these client fields are visible only inside this assembly; ResetAllClientValues
    ''' clears them and SetAllClientValues fills them from a keyed collection.
    ''' </summary>
    Friend ClientSurnameToEdit As GBasic.GBString

    ''
    '' Skicard cards information
    ''
    Public CardNumberToEdit As GBasic.GBString
    ''' <summary>
    ''' Card group label of the current card; not cleared by ResetAllClientValues.
    ''' </summary>
    Public CardGroupLabelToEdit As GBasic.GBString
    ''' <summary>
    ''' Guarantee and client-type fields, filled by SetAllClientValues from the keys
    ''' ClientGuaranteeTypeToEdit, ClientGuaranteeToEdit and ClientTypeListToEdit.
    ''' </summary>
    Friend ClientGuaranteeTypeToEdit As GBasic.GBString
    Friend ClientGuaranteeToEdit As GBasic.GBString
    Friend ClientTypeListToEdit As GBasic.GBString

    ''
    '' Client address information
    ''
    Friend ClientAddress1ToEdit As GBasic.GBString
    Friend ClientAddress2ToEdit As GBasic.GBString
    Friend ClientAddress3ToEdit As GBasic.GBString
    Friend ClientAddress4ToEdit As GBasic.GBString
    ''' <summary>
    ''' City and zip code come from the keys ClientCity and ClientZipCode.
    ''' </summary>
    Friend ClientCityToEdit As GBasic.GBString
    Friend ClientZipCodeToEdit As GBasic.GBString
    ''' <summary>
    ''' Parsed from an ISO 8601 string in SetAllClientValues and set to null, not to an empty value,
    ''' by ResetAllClientValues.
    ''' </summary>
    Friend ClientBirthDateToEdit As GBDate
    ''' <summary>
    ''' Title, nationality and country come from the keys ClientTitle, ClientNationality and
    ''' ClientCountry.
    ''' </summary>
    Friend ClientTitleToEdit As GBasic.GBString
    Friend ClientNationalityToEdit As GBasic.GBString
    Friend ClientCountryToEdit As GBasic.GBString

    ''
    '' Loyalty
    ''
    Public LoyaltyContractCodeToEdit As GBasic.GBString
    ''' <summary>
    ''' Loyalty contract label; with the code above, it is created empty in the constructor and not
    ''' cleared by ResetAllClientValues.
    ''' </summary>
    Public LoyaltyContractLabelToEdit As GBasic.GBString
    ''' <summary>
    ''' Creation, delivery and expiry dates of the loyalty card, each created as an empty GBDate in
    ''' the constructor.
    ''' </summary>
    Public LoyaltyCardCreationToEdit As GBasic.GBDate
    Public LoyaltyCardDeliveryToEdit As GBasic.GBDate
    Public LoyaltyCardExpirationToEdit As GBasic.GBDate

    ''
    '' Order Number
    ''
    Public OrderNumberToEdit As String

    ''
    '' Discount Rate
    ''
    Public DiscountRateToEdit As Double

    ''
    '' Operation Date
    ''
    Public OperationDateToEdit As DateTime
    ''
    '' For performance reason, we keep in cache if a list of item given by a list code is empty or not
    ''
    Private isListItemEmpty As Dictionary(Of String, Boolean)

    ''' <summary>
    ''' Looks up a company by code through MCompany; the first call made while the default company
    ''' code is empty also makes the given code the default.
    ''' </summary>
    Public Function FindCompany(ByVal CompanyCode As GBString, ByRef Comp As GCompany) As Boolean
        ' The default is set before the lookup, so it is set even when the lookup then fails.
        If Me.CompanyCode.Value = "" Then
            Me.CompanyCode.Value = CompanyCode.Value
        End If
        ' Comp receives the company when found.
        FindCompany = MCompany.FindCompany(CompanyCode, Comp)
    End Function

    ''' <summary>
    ''' Starts the company cursor held by MCompany; FindNextCompany continues from it, as in the two
    ''' ImportActionPads... loops.
    ''' </summary>
    Public Function FindFirstCompany(ByRef Company As GCompany) As Boolean
        FindFirstCompany = MCompany.FindFirst(Company)
    End Function

    ''' <summary>
    ''' Returns False once the company cursor is past the last company.
    ''' </summary>
    Public Function FindNextCompany(ByRef Company As GCompany) As Boolean
        FindNextCompany = MCompany.FindNext(Company)
    End Function

    ''' <summary>
    ''' Returns in p_cashDesk the central cash desk of the company; the setup routine near the end
    ''' of the class configures this desk.
    ''' </summary>
    Public Function FindCentral(ByVal p_companyCode As GBString, ByRef p_cashDesk As GCashDesk) As Boolean
        FindCentral = MCashDesk.FindCentral(p_companyCode, p_cashDesk)
    End Function


    ''' <summary>
    ''' Looks up an account through MPayment by company and code.
    ''' </summary>
    Public Function FindAccount(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Account As GAccount) As Boolean
        FindAccount = MPayment.FindAccount(CompanyCode, Code, Account)
    End Function

    ''' <summary>
    ''' Fills the given list with every contract customer of the company.
    ''' </summary>
    Public Function FindAllContractCustomer(ByVal CompanyCode As GBString, ByRef ContractCustomers As List(Of GContractCustomer)) As Boolean
        Return MContractCustomer.FindAllContractCustomer(CompanyCode, ContractCustomers)
    End Function

    ''' <summary>
    ''' Returns the contract customers whose label matches Label, as
    ''' MContractCustomer.FindContractCustomerListWithLabel decides.
    ''' </summary>
    Public Function FindContractCustomerListWithLabel(ByVal CompanyCode As GBString, ByVal Label As GBString, ByRef contractCustomerList As GCollectionGContractCustomer) As Boolean
        Return MContractCustomer.FindContractCustomerListWithLabel(CompanyCode, Label, contractCustomerList)
    End Function

    ''' <summary>
    ''' Looks up one contract customer by company and code.
    ''' </summary>
    Public Function FindContractCustomer(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef ContractCustomer As GContractCustomer) As Boolean
        FindContractCustomer = MContractCustomer.FindContractCustomer(CompanyCode, Code, ContractCustomer)
    End Function

    ''' <summary>
    ''' Kept for old callers: always includes suppliers, which the overload below leaves to the
    ''' caller.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirstContractCustomer(ByVal CompanyCode As GBString, ByRef ContractCustomer As GContractCustomer) As Boolean
        ' An unknown company code gives False before MContractCustomer is called.
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MContractCustomer.FindFirstContractCustomer(company, True, ContractCustomer)
    End Function

    ''' <summary>
    ''' Starts the contract customer cursor; FindNextContractCustomer continues it.
    ''' </summary>
    Public Function FindFirstContractCustomer(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef ContractCustomer As GContractCustomer) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MContractCustomer.FindFirstContractCustomer(company, WithSuppliers, ContractCustomer)
    End Function

    ''' <summary>
    ''' Overload for callers that already hold the company object, so no code lookup is needed.
    ''' </summary>
    Public Function FindFirstContractCustomer(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ContractCustomer As GContractCustomer) As Boolean
        FindFirstContractCustomer = MContractCustomer.FindFirstContractCustomer(Company, WithSuppliers, ContractCustomer)
    End Function

    ''' <summary>
    ''' Continues the cursor opened by one of the FindFirstContractCustomer overloads.
    ''' </summary>
    Public Function FindNextContractCustomer(ByRef ContractCustomer As GContractCustomer) As Boolean
        FindNextContractCustomer = MContractCustomer.FindNextContractCustomer(ContractCustomer)
    End Function

    ''' <summary>
    ''' Old overload that always includes supplier contracts.
    ''' </summary>
    <Obsolete>
    Public Function FindAllContracts(ByVal CompanyCode As GBString, ByRef List As GCollectionGAbstractGContract) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MContractCustomer.FindAllContracts(company, True, List)
    End Function

    ''' <summary>
    ''' Loads all contracts of the company into List, with or without supplier contracts.
    ''' </summary>
    Public Function FindAllContracts(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGContract) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MContractCustomer.FindAllContracts(company, WithSuppliers, List)
    End Function

    ''' <summary>
    ''' Looks up one contract by company and code through MContractCustomer.
    ''' </summary>
    Public Function FindContract(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GAbstractGContract) As Boolean
        FindContract = MContractCustomer.FindContract(CompanyCode, Code, Contract)
    End Function

    ''' <summary>
    ''' Picks the manager by paylater contract type: linear and non-linear contracts live in
    ''' different managers, and ETPCTNone or any other type returns False without a query.
    ''' </summary>
    Public Function FindPaylaterContract(ByVal ContractType As ETicketPaylaterContractType, ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Contract As GAbstractGPaylaterContract) As Boolean
        FindPaylaterContract = False
        Select Case ContractType
            Case ETicketPaylaterContractType.ETPCTNone
                FindPaylaterContract = False

            Case ETicketPaylaterContractType.ETPCTLinear
                FindPaylaterContract = MPaylaterLinearContract.FindContract(CompanyCode, Code, Contract)

            Case ETicketPaylaterContractType.ETPCTNoLinear
                FindPaylaterContract = MPaylaterNoLinearContract.FindContract(CompanyCode, Code, Contract)
        End Select

    End Function

    ''' <summary>
    ''' Loads every linear paylater contract of the company; an unknown company code gives False.
    ''' </summary>
    Public Function FindAllPaylaterLinearContracts(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPaylaterLinearContract.FindAllContracts(company, WithSuppliers, List)
    End Function

    ''' <summary>
    ''' Same as the linear version, for non-linear paylater contracts.
    ''' </summary>
    Public Function FindAllPaylaterNoLinearContracts(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef List As GCollectionGAbstractGPaylaterContract) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPaylaterNoLinearContract.FindAllContracts(company, WithSuppliers, List)
    End Function

    ''' <summary>
    ''' Loads all currencies of the company into Currencies.
    ''' </summary>
    Public Function FindAllCurrencies(ByVal CompanyCode As GBString, ByRef Currencies As List(Of GCurrency)) As Boolean
        FindAllCurrencies = MPayment.FindAllCurrencies(CompanyCode, Currencies)
    End Function

    ''' <summary>
    ''' Looks up one currency by company and code; Init uses it for MainCurrency, EuroCurrency and
    ''' SecondCurrency.
    ''' </summary>
    Public Function FindCurrency(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Curr As GCurrency) As Boolean
        FindCurrency = MPayment.FindCurrency(CompanyCode, Code, Curr)
    End Function

    ''' <summary>
    ''' Resolves the company code first and starts the currency cursor; FindNextCurrency continues
    ''' it.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef Currency As GCurrency) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        FindFirstCurrency = MPayment.FindFirstCurrency(company, WithSuppliers, Currency)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstCurrency(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Currency As GCurrency) As Boolean
        FindFirstCurrency = MPayment.FindFirstCurrency(Company, WithSuppliers, Currency)
    End Function

    ''' <summary>
    ''' Continues the cursor opened by FindFirstCurrency.
    ''' </summary>
    Public Function FindNextCurrency(ByRef Currency As GCurrency) As Boolean
        FindNextCurrency = MPayment.FindNextCurrency(Currency)
    End Function

    ''' <summary>
    ''' Looks up a currency of the company by its alphabetic code instead of its stored code.
    ''' </summary>
    Public Function FindCurrencyByCodeAlpha(ByVal CompanyCode As GBString, ByVal CodeAlpha As GBString, ByRef Curr As GCurrency) As Boolean
        FindCurrencyByCodeAlpha = MPayment.FindCurrencyByCodeAlpha(CompanyCode, CodeAlpha, Curr)
    End Function

    ''' <summary>
    ''' Old overload that always uses the default CompanyCode field.
    ''' </summary>
    <Obsolete>
    Public Function FindCurrency(ByVal Code As GBString, ByRef Curr As GCurrency) As Boolean
        FindCurrency = MPayment.FindCurrency(CompanyCode, Code, Curr)
    End Function
    ''' <summary>
    ''' Created empty in the constructor and filled by Init from the main currency keys of GDConfig;
    ''' it stays empty if that lookup fails, because Init does not check the result.
    ''' </summary>
    Public MainCurrency As GCurrency

    ''' <summary>
    ''' Looks up a currency by ISO code, with no company argument.
    ''' </summary>
    Public Function FindCurrencyByCodeIso(ByVal CodeIso As GBString, ByRef Curr As GCurrency) As Boolean
        FindCurrencyByCodeIso = MPayment.FindCurrencyByCodeIso(CodeIso, Curr)
    End Function

    ''' <summary>
    ''' Filled by Init with code 978 under the company of the main currency; like MainCurrency, a
    ''' failed lookup leaves it empty.
    ''' </summary>
    Public EuroCurrency As GCurrency
    ''' <summary>
    ''' Not created in the constructor: it stays Nothing unless Init finds a company with a second
    ''' currency code, so callers must test for Nothing.
    ''' </summary>
    Public SecondCurrency As GCurrency

    ''' <summary>
    ''' Deletes all exchange rates through MPayment; GCommit is passed on unchanged.
    ''' </summary>
    Public Function DeleteAllExchangeRate(ByVal GCommit As Boolean) As Boolean
        DeleteAllExchangeRate = MPayment.DeleteAllExchangeRate(GCommit)
    End Function

    ''' <summary>
    ''' Looks up a tax by company and code.
    ''' </summary>
    Public Function FindTax(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Tax As GTax) As Boolean
        FindTax = MPayment.FindTax(CompanyCode, Code, Tax)
    End Function

    ''' <summary>
    ''' Returns in TaxRate the rate of a tax valid on TDate.
    ''' </summary>
    Public Function FindTaxRate(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal TDate As GBDate, ByRef TaxRate As GBasic.GBDouble) As Boolean
        FindTaxRate = MPayment.FindTaxRate(CompanyCode, Code, TDate, TaxRate)
    End Function

    ''' <summary>
    ''' Fills p_cashDesks with every cash desk of the company.
    ''' </summary>
    Public Function GetAllCashDesks(ByVal p_companyCode As GBString, ByRef p_cashDesks As GCollectionGCashDesk) As Boolean

        GetAllCashDesks = MCashDesk.GetAllCashDesks(p_companyCode, p_cashDesks)

    End Function

    ''' <summary>
    ''' Maps a cash desk type flag to the stored type code. The flags are powers of two, so a
    ''' combined value such as 3 matches no case.
    ''' </summary>
    Public Function GetCDTCodeFromEnum(ByVal p_ECDTCode As Int16) As GBString
        Dim s As New GBString

        ' Example: 4 gives "2-INT" and 32 gives "5-SMC"; these are the codes that
        ' AddAllCashDeskTypes creates. Any other value leaves the new GBString unset.
        Select Case p_ECDTCode
            Case 1
                s.Value = "0-CEN"
            Case 2
                s.Value = "1-AUX"
            Case 4
                s.Value = "2-INT"
            Case 8
                s.Value = "3-AIC"
            Case 16
                s.Value = "4-CDK"
            Case 32
                s.Value = "5-SMC"
        End Select

        GetCDTCodeFromEnum = s

    End Function

    ''' <summary>
    ''' Returns the loaded component that handles the contract type, or Nothing for other types. It
    ''' is also Nothing when InitGDCComponents did not load that component.
    ''' </summary>
    Public Function GetGDCComponentFromEnum(ByVal contractType As EContractCUType) As GAbstractGDCComponent
        Select Case contractType
            Case EContractCUType.ECCUTBlockContract
                Return GDCB
            Case EContractCUType.ECCUTBedDayContract
                Return GDCBedDay
            Case EContractCUType.ECCUTReservationContract
                Return GDCReservation
            Case EContractCUType.ECCUTCommContract
                Return GDCComm
            Case EContractCUType.ECCUTRideContract
                Return GDCRide
            Case Else
                Return Nothing

        End Select
    End Function

    ''' <summary>
    ''' Adds the five component fields as they are, Nothing included, so anyone iterating the result
    ''' must skip Nothing entries. The order here puts Ride before Comm.
    ''' </summary>
    Public Function GetAllGDCComponents() As GCollectionGAbstractGDCComponent
        Dim gdcs As New GCollectionGAbstractGDCComponent

        gdcs.Add(GDCB)
        gdcs.Add(GDCBedDay)
        gdcs.Add(GDCReservation)
        gdcs.Add(GDCRide)
        gdcs.Add(GDCComm)

        GetAllGDCComponents = gdcs
    End Function


    ''' <summary>
    ''' Only ECNCCDTCentral (0) gives a result, the GSafe company code "CashDeskType" under which
    ''' cash desk type profiles are stored; any other value returns Nothing.
    ''' </summary>
    Public Function GetProfilCodeFromEnum(ByVal pi_enum As Int16) As GBString

        Select Case pi_enum
            Case ECNCCashDeskType.ECNCCDTCentral
                GetProfilCodeFromEnum = New GBString("CashDeskType")
        End Select

    End Function

    ''' <summary>
    ''' The answer is written to pb_result; the return value is the one
    ''' MCashDesk.WithAtLeastOneInterCentral gives.
    ''' </summary>
    Public Function WithAtLeastOneInterCentral(ByRef pb_result As Boolean) As Boolean

        WithAtLeastOneInterCentral = MCashDesk.WithAtLeastOneInterCentral(pb_result)

    End Function


    ''' <summary>
    ''' Returns the tax contained in a tax-inclusive amount; a null amount, a zero rate or a null
    ''' rate gives 0.
    ''' </summary>
    Public Function ExtractTax(ByVal Amount As GBDouble, ByVal TaxRate As GBDouble) As GBDouble
        Dim sTax As New GBDouble
        If Amount.DoubleIsNull() Then
            sTax.Value = 0
        ElseIf TaxRate.Value = 0 Or TaxRate.DoubleIsNull Then
            sTax.Value = 0
        Else
            ' Amount minus its tax-free part. Example: amount 120 and rate 20 give 120 - 12000/120
            ' = 120 - 100 = 20.
            sTax.Value = Amount.Value - (Amount.Value * 100) / (100 + TaxRate.Value)
        End If
        ExtractTax = sTax
    End Function

    ''' <summary>
    ''' Looks up a product type by company and code through MTicket.
    ''' </summary>
    Public Function FindProductType(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef ProductType As GProductType) As Boolean
        FindProductType = MTicket.FindProductType(CompanyCode, Code, ProductType)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstProductType(ByVal CompanyCode As GBString, ByRef ProductType As GProductType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstProductType(company, True, ProductType)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the product type cursor; FindNextProductType continues it.
    ''' </summary>
    Public Function FindFirstProductType(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef ProductType As GProductType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstProductType(company, WithSuppliers, ProductType)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstProductType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef ProductType As GProductType) As Boolean
        FindFirstProductType = MTicket.FindFirstProductType(Company, WithSuppliers, ProductType)
    End Function

    ''' <summary>
    ''' Continues the product type cursor.
    ''' </summary>
    Public Function FindNextProductType(ByRef ProductType As GProductType) As Boolean
        FindNextProductType = MTicket.FindNextProductType(ProductType)
    End Function

    ''' <summary>
    ''' Loads all product types of the company into ProductTypes.
    ''' </summary>
    Public Function FindAllProductTypes(ByVal CompanyCode As GBString, ByRef ProductTypes As List(Of GProductType)) As Boolean
        FindAllProductTypes = MTicket.FindAllProductTypes(CompanyCode, ProductTypes)
    End Function

    ''' <summary>
    ''' Looks up a customer type by company and code.
    ''' </summary>
    Public Function FindCustomerType(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CustomerType As GCustomerType) As Boolean
        FindCustomerType = MTicket.FindCustomerType(CompanyCode, Code, CustomerType)
    End Function

    ''' <summary>
    ''' Loads every customer type of the company.
    ''' </summary>
    Public Function FindAllCustomerTypes(ByVal CompanyCode As GBString, ByRef CustomerTypes As List(Of GCustomerType)) As Boolean
        FindAllCustomerTypes = MTicket.FindAllCustomerTypes(CompanyCode, CustomerTypes)
    End Function

    ''' <summary>
    ''' Loads every validity of the company; FindValidity finds a single one by unit code and usage.
    ''' </summary>
    Public Function FindAllValidities(ByVal CompanyCode As GBString, ByRef Validities As List(Of GValidity)) As Boolean
        FindAllValidities = MTicket.FindAllValidities(CompanyCode, Validities)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstCustomerType(ByVal CompanyCode As GBString, ByRef CustomerType As GCustomerType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        FindFirstCustomerType = MTicket.FindFirstCustomerType(company, True, CustomerType)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the customer type cursor.
    ''' </summary>
    Public Function FindFirstCustomerType(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If IsNothing(company) Then Return False
        Return MTicket.FindFirstCustomerType(company, WithSuppliers, CustomerType)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstCustomerType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef CustomerType As GCustomerType) As Boolean
        FindFirstCustomerType = MTicket.FindFirstCustomerType(Company, WithSuppliers, CustomerType)
    End Function

    ''' <summary>
    ''' Continues the customer type cursor.
    ''' </summary>
    Public Function FindNextCustomerType(ByRef CustomerType As GCustomerType) As Boolean
        FindNextCustomerType = MTicket.FindNextCustomerType(CustomerType)
    End Function

    ''' <summary>
    ''' Looks up an advert by company and code through MPrinting.
    ''' </summary>
    Public Function FindAdvert(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Advert As GAdvert) As Boolean
        FindAdvert = MPrinting.FindAdvert(CompanyCode, Code, Advert)
    End Function

    ''' <summary>
    ''' Returns in Message the text of the advert that applies on TDate.
    ''' </summary>
    Public Function FindAdvertMessage(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal TDate As GBDate, ByRef Message As GBString) As Boolean
        FindAdvertMessage = MPrinting.FindAdvertMessage(CompanyCode, Code, TDate, Message)
    End Function

    ''' <summary>
    ''' Loads all product groups of the company.
    ''' </summary>
    Public Function FindAllProductGroups(ByVal companyCode As GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Return MTicketGroup.FindAllProductGroups(companyCode, productGroups)
    End Function

    ''' <summary>
    ''' Loads only the product groups of the given group type code, for example one made by
    ''' GetGroupTypeCode.
    ''' </summary>
    Public Function FindAllProductGroups(ByVal companyCode As GBString, ByVal groupType As GBString, ByRef productGroups As List(Of GGroup)) As Boolean
        Return MTicketGroup.FindAllProductGroups(companyCode, groupType, productGroups)
    End Function

    ''' <summary>
    ''' Old overload that searches the default CompanyCode.
    ''' </summary>
    <Obsolete>
    Public Function FindPaymentType(ByVal Code As GBString, ByRef PaymentType As GPaymentType) As Boolean
        FindPaymentType = MPayment.FindPaymentType(CompanyCode, Code, PaymentType)
    End Function

    ''' <summary>
    ''' Loads all payment types of the company.
    ''' </summary>
    Public Function FindAllPaymentTypes(ByVal CompanyCode As GBString, ByRef PaymentTypes As List(Of GPaymentType)) As Boolean
        FindAllPaymentTypes = MPayment.FindAllPaymentTypes(CompanyCode, PaymentTypes)
    End Function

    ''' <summary>
    ''' Looks up a payment type by company and code; the setup routine uses it to find payment type
    ''' "CC".
    ''' </summary>
    Public Function FindPaymentType(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PaymentType As GPaymentType) As Boolean
        FindPaymentType = MPayment.FindPaymentType(CompanyCode, Code, PaymentType)
    End Function

    ''' <summary>
    ''' Old overload: default CompanyCode, suppliers always included.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstPaymentType(ByRef PaymentType As GPaymentType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPayment.FindFirstPaymentType(company, True, PaymentType)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the payment type cursor.
    ''' </summary>
    Public Function FindFirstPaymentType(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPayment.FindFirstPaymentType(company, WithSuppliers, PaymentType)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstPaymentType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Return MPayment.FindFirstPaymentType(Company, WithSuppliers, PaymentType)
    End Function

    ''' <summary>
    ''' Continues the payment type cursor.
    ''' </summary>
    Public Function FindNextPaymentType(ByRef PaymentType As GPaymentType) As Boolean
        FindNextPaymentType = MPayment.FindNextPaymentType(PaymentType)
    End Function

    ''' <summary>
    ''' Starts a separate cursor over the payment types that can be used for a sale, optionally
    ''' leaving out contract-customer ones; FindNextPaymentTypeToSale continues it.
    ''' </summary>
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GBString, ByVal WithSuppliers As Boolean, ByVal WithoutContractCustomer As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        Dim comp As GCompany = GCompany.GetCompanyByCode(Company.Value)
        If comp Is Nothing Then Return False
        Return MPayment.FindFirstPaymentTypeToSale(comp, WithSuppliers, WithoutContractCustomer, PaymentType)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstPaymentTypeToSale(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal WithoutContractCustomer As Boolean, ByRef PaymentType As GPaymentType) As Boolean
        FindFirstPaymentTypeToSale = MPayment.FindFirstPaymentTypeToSale(Company, WithSuppliers, WithoutContractCustomer, PaymentType)
    End Function

    ''' <summary>
    ''' Continues the sale payment type cursor.
    ''' </summary>
    Public Function FindNextPaymentTypeToSale(ByRef PaymentType As GPaymentType) As Boolean
        FindNextPaymentTypeToSale = MPayment.FindNextPaymentTypeToSale(PaymentType)
    End Function

    ''' <summary>
    ''' Searches payment types by label with no company argument.
    ''' </summary>
    Public Function FindPaymentTypeListWithLabel(ByVal label As GBString, ByRef paymentTypeList As GCollectionGPaymentType) As Boolean
        Return MPayment.FindPaymentTypeListWithLabel(label, paymentTypeList)
    End Function

    ''' <summary>
    ''' Takes the calendar code before the calendar type, while FindFirstPeriodType takes them the
    ''' other way round; callers must follow each signature.
    ''' </summary>
    Public Function FindPeriodType(ByVal CompanyCode As GBString, ByVal Calendar_Code As GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Code As GBString, ByRef PeriodType As GPeriodType) As Boolean
        FindPeriodType = MPlanning.FindPeriodType(CompanyCode, Calendar_Code, Calendar_Type, Code, PeriodType)
    End Function

    ''' <summary>
    ''' Starts the period type cursor for one calendar; FindNextPeriodType continues it.
    ''' </summary>
    Public Function FindFirstPeriodType(ByVal CompanyCode As GBString, ByVal Calendar_Type As GDeclaration.ECalendarType, ByVal Calendar_Code As GBString, ByRef PeriodType As GPeriodType) As Boolean
        FindFirstPeriodType = MPlanning.FindFirstPeriodType(CompanyCode, Calendar_Type, Calendar_Code, PeriodType)
    End Function

    ''' <summary>
    ''' Continues the period type cursor.
    ''' </summary>
    Public Function FindNextPeriodType(ByRef PeriodType As GPeriodType) As Boolean
        FindNextPeriodType = MPlanning.FindNextPeriodType(PeriodType)
    End Function

    ''' <summary>
    ''' Fills PeriodTypeList with the period types of the calendar for the date range, as MPlanning
    ''' selects them.
    ''' </summary>
    Public Function FindPeriodTypeList(ByVal CompanyCode As GBString, ByVal Calendar_Code As GBString, ByVal startDate As GBDate, ByVal endDate As GBDate, ByRef PeriodTypeList As List(Of GPeriodType)) As Boolean
        FindPeriodTypeList = MPlanning.FindPeriodTypeList(CompanyCode, Calendar_Code, startDate, endDate, PeriodTypeList)
    End Function

    ''' <summary>
    ''' Returns the single period type that MPlanning picks for the date range.
    ''' </summary>
    Public Function FindBestPeriodType(ByVal CompanyCode As GBString, ByVal Calendar_Code As GBString, ByVal startDate As GBDate, ByVal endDate As GBDate, ByRef PeriodType As GPeriodType) As Boolean
        FindBestPeriodType = MPlanning.FindBestPeriodType(CompanyCode, Calendar_Code, startDate, endDate, PeriodType)
    End Function

    ''' <summary>
    ''' Private lookup of a printer type by its byte code.
    ''' </summary>
    Private Function FindPrinterType(ByVal Code As Byte, ByRef PrinterType As GPrinterType) As Boolean
        FindPrinterType = MPrinting.FindPrinterType(Code, PrinterType)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstPaper(ByVal CompanyCode As GBString, ByRef Paper As GPaper) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If IsNothing(company) Then Return False
        Return MPrinting.FindFirstPaper(company, True, Paper)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the paper cursor.
    ''' </summary>
    Public Function FindFirstPaper(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If IsNothing(company) Then Return False
        Return MPrinting.FindFirstPaper(company, WithSuppliers, Paper)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstPaper(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Paper As GPaper) As Boolean
        FindFirstPaper = MPrinting.FindFirstPaper(Company, WithSuppliers, Paper)
    End Function

    ''' <summary>
    ''' Continues the paper cursor.
    ''' </summary>
    Public Function FindNextPaper(ByRef Paper As GPaper) As Boolean
        FindNextPaper = MPrinting.FindNextPaper(Paper)
    End Function

    ''' <summary>
    ''' Looks up a paper by company and code.
    ''' </summary>
    Public Function FindPaper(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Paper As GPaper) As Boolean
        FindPaper = MPrinting.FindPaper(CompanyCode, Code, Paper)
    End Function

    ''' <summary>
    ''' Looks up a printing format by company and code.
    ''' </summary>
    Public Function FindPrintingFormat(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PrintingFormat As GPrintingFormat) As Boolean
        FindPrintingFormat = MPrinting.FindPrintingFormat(CompanyCode, Code, PrintingFormat)
    End Function

    ''' <summary>
    ''' Fills PrintingFormats with the formats for the ticket in the price group, for a sale or a
    ''' cancellation.
    ''' </summary>
    Public Function FindPrintingFormatForOPOS(ByVal PGCompanyCode As GBString, ByVal PGCode As GBString, ByVal Ticket As GTicket, ByVal SaleOrCancel As EPFType, ByRef PrintingFormats As GBasic.GGenericCollection(Of GPrintingFormat)) As Boolean
        Return MPrinting.FindPrintingFormatForOPOS(PGCompanyCode, PGCode, Ticket, SaleOrCancel, PrintingFormats)
    End Function

    ''' <summary>
    ''' Counts the formats of the three kinds into the ByRef arguments.
    ''' </summary>
    Public Function CountOPOSFormat(ByRef OPOSBarCodeNumber As Integer, ByRef OPOSKeyCardNumber As Integer, ByRef OPOSPaperNumber As Integer) As Boolean
        Return MPrinting.CountOPOSFormat(OPOSBarCodeNumber, OPOSKeyCardNumber, OPOSPaperNumber)
    End Function

    ''' <summary>
    ''' Looks up a support by company and code.
    ''' </summary>
    Public Function FindSupport(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Support As GSupport) As Boolean
        FindSupport = MPrinting.FindSupport(CompanyCode, Code, Support)
    End Function

    ''' <summary>
    ''' Starts the support cursor; unlike most cursors here, it takes the company code directly and
    ''' has no supplier option.
    ''' </summary>
    Public Function FindFirstSupport(ByVal CompanyCode As GBString, ByRef Support As GSupport) As Boolean
        FindFirstSupport = MPrinting.FindFirstSupport(CompanyCode, Support)
    End Function

    ''' <summary>
    ''' Continues the support cursor.
    ''' </summary>
    Public Function FindNextSupport(ByRef Support As GSupport) As Boolean
        FindNextSupport = MPrinting.FindNextSupport(Support)
    End Function

    ''' <summary>
    ''' Looks up a unit by company and code.
    ''' </summary>
    Public Function FindUnit(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Unit As GUnit) As Boolean
        Return MTicket.FindUnit(CompanyCode, Code, Unit)
    End Function

    ''' <summary>
    ''' Looks up the validity of a unit for a given usage; GetLabel and GetSortOrder use it for
    ''' units.
    ''' </summary>
    Public Function FindValidity(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Integer, ByRef Validity As GValidity) As Boolean
        Return MTicket.FindValidity(CompanyCode, Code, Usage, Validity)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstUnit(ByVal CompanyCode As GBString, ByRef Unit As GUnit) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstUnit(company, True, Unit)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the unit cursor.
    ''' </summary>
    Public Function FindFirstUnit(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstUnit(company, WithSuppliers, Unit)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstUnit(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Unit As GUnit) As Boolean
        Return MTicket.FindFirstUnit(Company, WithSuppliers, Unit)
    End Function

    ''' <summary>
    ''' Continues the unit cursor.
    ''' </summary>
    Public Function FindNextUnit(ByRef Unit As GUnit) As Boolean
        Return MTicket.FindNextUnit(Unit)
    End Function

    ''' <summary>
    ''' Looks up an additional-information definition by company and code.
    ''' </summary>
    Public Function FindMoreInfo(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        FindMoreInfo = MMoreInfo.FindMoreInfo(CompanyCode, Code, MoreInfo)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstMoreInfo(ByVal CompanyCode As GBString, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MMoreInfo.FindFirst(company, True, MoreInfo)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the additional-information cursor.
    ''' </summary>
    Public Function FindFirstMoreInfo(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MMoreInfo.FindFirst(company, WithSuppliers, MoreInfo)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstMoreInfo(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef MoreInfo As GMoreInfo) As Boolean
        Return MMoreInfo.FindFirst(Company, WithSuppliers, MoreInfo)
    End Function

    ''' <summary>
    ''' Continues the additional-information cursor.
    ''' </summary>
    Public Function FindNextMoreInfo(ByRef MoreInfo As GMoreInfo) As Boolean
        FindNextMoreInfo = MMoreInfo.FindNext(MoreInfo)
    End Function

    ''' <summary>
    ''' Searches the ticket in ReservedPriceGroup, with CompanyCode used as both the price group
    ''' company and the ticket company.
    ''' </summary>
    Public Function FindTicket(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        FindTicket = MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstTicket(ByVal CompanyCode As GBString, ByRef Ticket As GTicket) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstTicket(company, True, Ticket)
    End Function

    ''' <summary>
    ''' Starts a ticket cursor across every company, with no company filter.
    ''' </summary>
    Public Function FindFirstTicketAllCompanies(ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicketAllCompanies(Ticket)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the ticket cursor; FindNextTicket continues it.
    ''' </summary>
    Public Function FindFirstTicket(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.FindFirstTicket(company, WithSuppliers, Ticket)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstTicket(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicket(Company, WithSuppliers, Ticket)
    End Function

    ''' <summary>
    ''' Label search limited to the reserved price group held by GDI.
    ''' </summary>
    Public Function FindTicketListWithLabel(ByVal CompanyCode As GBString, ByVal Label As GBString, ByRef ticketList As GCollectionGTicket) As Boolean
        Return MTicket.FindTicketListWithLabel(CompanyCode, GDI.ReservedPriceGroup, Label, ticketList)
    End Function

    ''' <summary>
    ''' Continues the ticket cursor.
    ''' </summary>
    Public Function FindNextTicket(ByRef Ticket As GTicket) As Boolean
        FindNextTicket = MTicket.FindNextTicket(Ticket)
    End Function

    ''' <summary>
    ''' Starts a cursor over tickets that carry an external reference; FindNextTicketWithExternalRef
    ''' continues it.
    ''' </summary>
    Public Function FindFirstTicketWithExternalRef(ByVal Company As GCompany,
                                           ByVal WithSuppliers As Boolean,
                                           ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindFirstTicketWithExternalRef(Company, WithSuppliers, Ticket)
    End Function

    ''' <summary>
    ''' Continues the external-reference ticket cursor.
    ''' </summary>
    Public Function FindNextTicketWithExternalRef(ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindNextTicketWithExternalRef(Ticket)
    End Function

    ''' <summary>
    ''' Fills Tickets with the tickets of the company that match the given product type, customer
    ''' type, unit and usage keys.
    ''' </summary>
    Public Function FindAllTickets(ByVal CompanyCode As GBString, ByVal ProductType_CompanyCode As GBString, ByVal ProductType_Code As GBString, ByVal CustomerType_CompanyCode As GBString, ByVal CustomerType_Code As GBString, ByVal Unit_CompanyCode As GBString, ByVal Unit_Code As GBString, ByVal Usage As Short, ByRef Tickets As List(Of GTicket)) As Boolean

        FindAllTickets = MTicket.FindAllTickets(CompanyCode, ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code, Usage, Tickets)

    End Function

    Public Function FindAllTickets(ByVal CompanyCode As GBString, ByRef Tickets As List(Of GTicket)) As Boolean

        ' Passes Nothing for every type and unit key and -1 for usage to the full overload.
        FindAllTickets = FindAllTickets(CompanyCode, Nothing, Nothing, Nothing, Nothing, Nothing, Nothing, -1, Tickets)

    End Function

    ''' <summary>
    ''' Old variant: searches the price group under the default company, then falls back to the
    ''' ticket company's ReservedPriceGroup.
    ''' </summary>
    <Obsolete>
    Public Function FindTicketInPG(ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean

        Dim found As Boolean
        Dim foundInPriceGroup As Boolean
        ' Stays True when the first search succeeds; otherwise the fallback result replaces it.
        found = True
        foundInPriceGroup = MTicket.FindTicket(Me.CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket)
        If Not foundInPriceGroup Then
            found = MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
        End If
        FindTicketInPG = found

    End Function

    ''' <summary>
    ''' Searches only the given price group, with no fallback to the reserved group.
    ''' </summary>
    Public Function IsExistTicketInPG(ByVal PriceGroup_CompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean
        Return MTicket.FindTicket(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket)
    End Function

    ''' <summary>
    ''' Searches the given price group first, then the reserved price group of the ticket company.
    ''' Example: if price group WINTR holds no ticket with this code and MinUnit, the reserved group
    ''' is searched and its result is returned.
    ''' </summary>
    Public Function FindTicketInPG(ByVal PriceGroup_CompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal MinUnit As Short, ByRef Ticket As GTicket) As Boolean

        Dim found As Boolean
        Dim foundInPriceGroup As Boolean
        found = True
        foundInPriceGroup = MTicket.FindTicket(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, MinUnit, Ticket)
        If Not foundInPriceGroup Then
            found = MTicket.FindTicket(CompanyCode, ReservedPriceGroup, CompanyCode, Code, MinUnit, Ticket)
        End If
        FindTicketInPG = found

    End Function
    ''' <summary>
    ''' Finds a ticket by code and usage rather than by its full key, in the reserved price group of
    ''' the ticket company.
    ''' </summary>
    Public Function FindTicketWithoutKey(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        FindTicketWithoutKey = MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
    End Function

    Public Function FindTicketWithoutKey(ByVal ProductTypeKey As GCodeAndCompany, ByVal ConsumerTypeKey As GCodeAndCompany, ByVal UnitKey As GCodeAndCompany, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        ' The reserved price group is taken under the company of the product type key.
        FindTicketWithoutKey = MTicket.FindTicketWithoutKey(New GCodeAndCompany(GDI.ReservedPriceGroup.Value, ProductTypeKey.CompanyCode), ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket)
    End Function

    ''' <summary>
    ''' Old variant: the price group is looked up under the ticket's company, with fallback to the
    ''' reserved price group.
    ''' </summary>
    <Obsolete>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim found As Boolean
        Dim foundInPriceGroup As Boolean
        found = True
        foundInPriceGroup = MTicket.FindTicketWithoutKey(CompanyCode, PriceGroupCode, CompanyCode, Code, Usage, Ticket)
        If Not foundInPriceGroup Then
            found = MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
        End If
        FindTicketWithoutKeyInPG = found
    End Function

    ''' <summary>
    ''' Given price group first, then the reserved price group under the ticket's company.
    ''' </summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroup_CompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim ok = True
        If Not MTicket.FindTicketWithoutKey(PriceGroup_CompanyCode, PriceGroupCode, CompanyCode, Code, Usage, Ticket) Then
            ok = MTicket.FindTicketWithoutKey(CompanyCode, GDI.ReservedPriceGroup, CompanyCode, Code, Usage, Ticket)
        End If
        FindTicketWithoutKeyInPG = ok
    End Function

    ''' <summary>
    ''' Key-based form: on failure it searches the reserved price group under the company of the
    ''' requested price group key.
    ''' </summary>
    Public Function FindTicketWithoutKeyInPG(ByVal PriceGroupKey As GCodeAndCompany, ByVal ProductTypeKey As GCodeAndCompany, ByVal ConsumerTypeKey As GCodeAndCompany, ByVal UnitKey As GCodeAndCompany, ByVal Usage As Short, ByRef Ticket As GTicket) As Boolean
        Dim ok = True
        If Not MTicket.FindTicketWithoutKey(PriceGroupKey, ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket) Then
            ok = MTicket.FindTicketWithoutKey(New GCodeAndCompany(GDI.ReservedPriceGroup.Value, PriceGroupKey.CompanyCode), ProductTypeKey, ConsumerTypeKey, UnitKey, Usage, Ticket)
        End If
        FindTicketWithoutKeyInPG = ok
    End Function

    ''' <summary>
    ''' Checks whether a ticket exists for the type, unit and usage keys and writes its company,
    ''' code and unit range into the ByRef arguments.
    ''' </summary>
    Public Function IsExistTicket(ByVal ProductType_CompanyCode As String, ByVal ProductType_Code As String, ByVal CustomerType_CompanyCode As String, ByVal CustomerType_Code As String, ByVal Unit_CompanyCode As String, ByVal Unit_Code As String, ByVal Usage As Short, ByRef CompanyCode As String, ByRef TicketCode As String, Optional ByRef MinUnit As Short = 0, Optional ByRef MaxUnit As Short = 0) As Boolean
        Return MTicket.IsExistTicket(ProductType_CompanyCode, ProductType_Code, CustomerType_CompanyCode, CustomerType_Code, Unit_CompanyCode, Unit_Code, Usage, CompanyCode, TicketCode, MinUnit, MaxUnit)
    End Function

    ''' <summary>
    ''' Passes True as the third argument to MCashier.FindCashier; ConnectCashier later reloads the
    ''' cashier with False.
    ''' </summary>
    Public Function FindCashier(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef Cashier As GCashier) As Boolean
        FindCashier = MCashier.FindCashier(CompanyCode, Code, True, Cashier)
    End Function

    ''' <summary>
    ''' Loads every cashier of the company into Cashiers.
    ''' </summary>
    Public Function FindAllCashier(ByVal CompanyCode As GBString, ByRef Cashiers As List(Of GCashier)) As Boolean
        FindAllCashier = MCashier.FindAllCashier(CompanyCode, Cashiers)
    End Function

    ''' <summary>
    ''' Forwards the profile key to MCashier.ValidateDeleteProfile and returns its answer.
    ''' </summary>
    Public Function ValidateDeleteProfile(ByVal profile_CompanyCode As GBString, ByVal profile_Code As GBString) As Boolean
        ValidateDeleteProfile = MCashier.ValidateDeleteProfile(profile_CompanyCode, profile_Code)
    End Function
    ''' <summary>
    ''' Finds the local cash desk from the GBasic lock key, records its type in CashDeskTypeCode,
    ''' then connects the cashier. When CDeskIdIsNecessary is False, a missing key or cash desk does
    ''' not block the connection.
    ''' </summary>
    Public Function Connect(ByVal CompanyCode As GBString, ByVal CashierCode As GBString, ByVal Password As GBString, ByVal CDeskIdIsNecessary As Boolean, ByVal Cashier As GCashier, ByVal CashDesk As GCashDesk) As Boolean
        Dim ok As Boolean


        Dim sKey As New GBString
        ' sKey is filled by GB.LockKey; the cash desk registered with this key is the local desk.
        ok = GBasicGBGlobal_definst.GB.LockKey(sKey)
        If ok Then
            ok = MCashDesk.FindCashDeskWithLockKey(sKey.Value, CashDesk)
            If ok Then
                ' ConnectCashier filters the cashier's services by the profile of this type, so
                ' this must be set first.
                CashDeskTypeCode.Value = CashDesk.CashDeskType_Code.Value
            Else
                ' If GB.LockKey fails, this branch does not run and CashDeskTypeCode keeps its
                ' earlier value.
                CashDeskTypeCode.Value = ""
            End If
        End If
        ' Ignores any failure of the cash desk lookup when a cash desk is not required.
        If Not CDeskIdIsNecessary Then
            ok = True
        End If
        If ok Then
            ' Runs only when the cash desk step succeeded or was not required.
            ok = ConnectCashier(CompanyCode, CashierCode, Password, Cashier)
        End If

        Connect = ok

    End Function

    ''' <summary>
    ''' Checks a cashier or administrator by company, code and password through MCashier.
    ''' </summary>
    Public Function FindCashierAndAdministrator(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal Password As GBString, ByRef Cashier As GCashier) As Boolean
        FindCashierAndAdministrator = MCashier.FindCashierAndAdministrator(CompanyCode, Code, Password, Cashier)
    End Function

    ''' <summary>
    ''' Copies the login data into Cashier, then, for non-administrators, loads the cashier, checks
    ''' date, password, services allowed by the cash desk type profile and activity. Returns False
    ''' at the first failed step.
    ''' </summary>
    Public Function ConnectCashier(ByVal CompanyCode As GBString, ByVal CashierCode As GBString, ByVal Password As GBString, ByRef Cashier As GCashier) As Boolean


        Dim ok As Boolean = True

        ' IsAdmin is checked on this object after these three fields are set.
        Cashier.CompanyCode.Value = CompanyCode.Value
        Cashier.Code.Value = CashierCode.Value
        Cashier.Password.Value = Password.Value

        If Not Cashier.IsAdmin Then

            ' AndAlso stops at the first failure, so ValidatePassword runs only for a cashier that
            ' was found and whose date is valid.
            ok = GDI.FindCashier(CompanyCode, CashierCode, Cashier) AndAlso Cashier.ValidateDate AndAlso Cashier.ValidatePassword(Password)
        End If
        If Not ok Then
            Return False
        End If

        '-------------

        If Cashier.IsAdmin Then
            ' Administrators skip the profile filter and the activity check.
            Return True
        Else
            Dim Profile As New GSafe.GProfile
            ' Cash desk type profiles are stored under the GSafe company "CashDeskType" with the
            ' type code as profile code; AddNewCashDeskType creates them. A missing profile blocks
            ' the connection.
            ok = GSafeGSGlobal_definst.GSA.FindProfile(New GBasic.GBString("CashDeskType"), CashDeskTypeCode, Profile)
            If Not ok Then
                Return False
            End If

            Dim Service As New GSafe.GService
            Dim collectionService As New Collection
            'Check profile of cash desk type
            For i As Integer = 1 To Cashier.Profile.CServices.Count
                ' CServices is indexed from 1. Only services that the cash desk type profile
                ' allows are kept, keyed by service code; two services with the same code would
                ' make Collection.Add throw.
                Service = Cashier.Profile.CServices.Item(i)
                If Profile.Allow(Service.Code.Value) Then
                    collectionService.Add(Service, Service.Code.Value, Nothing, Nothing)
                End If
            Next
            ' Replaces the cashier's service list with the filtered one, so later rights checks
            ' see only the allowed services.
            Cashier.Profile.CServices = collectionService

            '-------------
            ok = MCashier.FindCashier(CompanyCode, CashierCode, False, Cashier)
            ' The cashier is reloaded with the flag False before ValidateActivity is checked.
            If Not ok Then
                Return False
            End If

            If Not Cashier.ValidateActivity() Then
                Return False
            End If
        End If

        Return True

    End Function

    ''' <summary>
    ''' Looks up a GSafe service by code through the GSafe global instance.
    ''' </summary>
    Public Function FindService(ByVal Code As GBString, ByRef Service As GSafe.GService) As Boolean
        FindService = GSafeGSGlobal_definst.GSA.FindService(Code, Service)
    End Function

    ''' <summary>
    ''' Looks up a cash desk by company and code.
    ''' </summary>
    Public Function FindCashDesk(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CashDesk As GCashDesk) As Boolean
        FindCashDesk = MCashDesk.FindCashDesk(CompanyCode, Code, CashDesk)
    End Function

    ''' <summary>
    ''' Starts the cash desk cursor of the company.
    ''' </summary>
    Public Function FindFirstCashDesk(ByVal CompanyCode As GBString, ByRef CashDesk As GCashDesk) As Boolean
        FindFirstCashDesk = MCashDesk.FindFirstCashDesk(CompanyCode, CashDesk)
    End Function

    ''' <summary>
    ''' Continues the cash desk cursor.
    ''' </summary>
    Public Function FindNextCashDesk(ByRef CashDesk As GCashDesk) As Boolean
        FindNextCashDesk = MCashDesk.FindNextCashDesk(CashDesk)
    End Function

    ''' <summary>
    ''' Looks up a cash desk type by code, such as "0-CEN".
    ''' </summary>
    Public Function FindCashDeskType(ByVal Code As GBString, ByRef CashDeskType As GCashDeskType) As Boolean
        FindCashDeskType = MCashDesk.FindCashDeskType(Code, CashDeskType)
    End Function

    ''' <summary>
    ''' Only the lock key value is passed on to MCashDesk.
    ''' </summary>
    Public Function FindCashDeskWithLockKey(ByVal CompanyCode As GBString, ByVal lockKey As GBString, ByRef CashDesk As GCashDesk) As Boolean
        Return MCashDesk.FindCashDeskWithLockKey(lockKey.Value, CashDesk)
    End Function

    ''' <summary>
    ''' Same lookup as in Connect, without changing CashDeskTypeCode.
    ''' </summary>
    Public Function FindMyLocalCashDesk(ByVal CompanyCode As GBString, ByRef CashDesk As GCashDesk) As Boolean
        Dim ok As Boolean
        Dim sKey As New GBString
        ok = GBasicGBGlobal_definst.GB.LockKey(sKey)
        If ok Then
            ok = FindCashDeskWithLockKey(CompanyCode, sKey, CashDesk)
        End If
        Return ok
    End Function

    ''' <summary>
    ''' Returns in CashdeskCode the code of the cash desk of the company that holds lockKey.
    ''' </summary>
    Public Function GetCashdeskCode(ByVal CompanyCode As GBString, ByVal lockKey As GBString, ByRef CashdeskCode As GBString) As Boolean
        Return MCashDesk.GetCashdeskCode(CompanyCode, lockKey, CashdeskCode)
    End Function

    ''' <summary>
    ''' Starts the cash desk model cursor.
    ''' </summary>
    Public Function FindFirstCashDeskModel(ByVal CompanyCode As GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        FindFirstCashDeskModel = MCashDesk.FindFirstCashDeskModel(CompanyCode, CashDeskModel)
    End Function

    ''' <summary>
    ''' Continues the cash desk model cursor.
    ''' </summary>
    Public Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        FindNextCashDeskModel = MCashDesk.FindNextCashDeskModel(CashDeskModel)
    End Function

    ''' <summary>
    ''' Loads every cash desk model of the company.
    ''' </summary>
    Public Function FindAllCashDeskModel(ByVal CompanyCode As GBString, ByRef CashDeskModels As List(Of GCashDeskModel)) As Boolean
        FindAllCashDeskModel = MCashDesk.FindAllCashDeskModel(CompanyCode, CashDeskModels)
    End Function

    ''' <summary>
    ''' Looks up a cash desk model by company and code.
    ''' </summary>
    Public Function FindCashDeskModel(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef CashDeskModel As GCashDeskModel) As Boolean
        FindCashDeskModel = MCashDesk.FindCashDeskModel(CompanyCode, Code, CashDeskModel)
    End Function

    ''' <summary>
    ''' Looks up a calendar by company, code and calendar type.
    ''' </summary>
    Public Function FindCalendar(ByVal CompanyCode As GBString, ByVal Code As GBString, ByVal CType_Renamed As ECalendarType, ByRef Calendar As GCalendar) As Boolean
        FindCalendar = MPlanning.FindCalendar(CompanyCode, Code, CType_Renamed, Calendar)
    End Function

    ''' <summary>
    ''' Returns every calendar of the given type as a collection rather than through a ByRef
    ''' argument.
    ''' </summary>
    Public Function FindAllCalendar(ByVal CalType As ECalendarType) As GBasic.GGenericCollection(Of GCalendar)
        FindAllCalendar = MPlanning.FindAllCalendar(CalType)
    End Function

    ''' <summary>
    ''' Looks up a period by company and internal reference.
    ''' </summary>
    Public Function FindPeriod(ByVal CompanyCode As GBString, ByVal InternalRef As Double, ByRef Period As GPeriod) As Boolean
        FindPeriod = MPlanning.FindPeriod(CompanyCode, InternalRef, Period)
    End Function

    ''' <summary>
    ''' Looks up the price of a ticket for a price group, period type and currency, each given with
    ''' its own company code.
    ''' </summary>
    Public Function FindPrice(ByVal PriceGroup_CompanyCode As GBString,
                              ByVal PriceGroup_Code As GBString,
                              ByVal Ticket_CompanyCode As GBString,
                              ByVal Ticket_Code As GBString,
                              ByVal Ticket_MinUnit As Short,
                              ByVal PeriodType_CompanyCode As GBString,
                              ByVal PeriodType_cal As GBString,
                              ByVal PeriodType_CalType As ECalendarType,
                              ByVal PeriodType_Code As GBString,
                              ByVal TCurrency_CompanyCode As GBString,
                              ByVal TCurrency_Code As GBString,
                              ByRef Price As GPrice) As Boolean
        FindPrice = MPriceGroup.FindPrice(PriceGroup_CompanyCode, PriceGroup_Code, Ticket_CompanyCode, Ticket_Code, Ticket_MinUnit, PeriodType_CompanyCode, PeriodType_cal, PeriodType_CalType, PeriodType_Code, TCurrency_CompanyCode, TCurrency_Code, Price)
    End Function

    ''' <summary>
    ''' Old overload: the single CompanyCode is used as the company of the price group, ticket,
    ''' period type and currency.
    ''' </summary>
    <Obsolete>
    Public Function FindPrice(ByVal CompanyCode As GBString, ByVal PriceGroup_Code As GBString, ByVal Ticket_Code As GBString, ByVal Ticket_MinUnit As Short, ByVal PeriodType_cal As GBString, ByVal PeriodType_CalType As ECalendarType, ByVal PeriodType_Code As GBString, ByVal TCurrency_Code As GBString, ByRef Price As GPrice) As Boolean
        FindPrice = MPriceGroup.FindPrice(CompanyCode, PriceGroup_Code, CompanyCode, Ticket_Code, Ticket_MinUnit, CompanyCode, PeriodType_cal, PeriodType_CalType, PeriodType_Code, CompanyCode, TCurrency_Code, Price)
    End Function

    ''' <summary>
    ''' Searches price groups by label within the company.
    ''' </summary>
    Public Function FindPriceGroupListWithLabel(ByVal CompanyCode As GBString, ByVal Label As GBString, ByRef priceGroupList As GCollectionGPriceGroup) As Boolean
        Return MPriceGroup.FindPriceGroupListWithLabel(CompanyCode, Label, priceGroupList)
    End Function

    ''' <summary>
    ''' Looks up a price group by company and code.
    ''' </summary>
    Public Function FindPriceGroup(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        FindPriceGroup = MPriceGroup.FindPriceGroup(CompanyCode, Code, PriceGroup)
    End Function

    ''' <summary>
    ''' Loads every price group of the company.
    ''' </summary>
    Public Function FindAllPriceGroup(ByVal CompanyCode As GBString, ByRef PriceGroups As List(Of GPriceGroup)) As Boolean
        FindAllPriceGroup = MPriceGroup.FindAllPriceGroup(CompanyCode, PriceGroups)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function FindFirstPriceGroup(ByVal CompanyCode As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPriceGroup.FindFirst(company, True, PriceGroup)
    End Function

    ''' <summary>
    ''' Resolves the company and starts the price group cursor.
    ''' </summary>
    Public Function FindFirstPriceGroup(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MPriceGroup.FindFirst(company, WithSuppliers, PriceGroup)
    End Function

    ''' <summary>
    ''' Overload taking the company object directly.
    ''' </summary>
    Public Function FindFirstPriceGroup(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByRef PriceGroup As GPriceGroup) As Boolean
        Return MPriceGroup.FindFirst(Company, WithSuppliers, PriceGroup)
    End Function

    ''' <summary>
    ''' Continues the price group cursor.
    ''' </summary>
    Public Function FindNextPriceGroup(ByRef PriceGroup As GPriceGroup) As Boolean
        FindNextPriceGroup = MPriceGroup.FindNext(PriceGroup)
    End Function

    ''' <summary>
    ''' Returns the price group that MPriceGroup marks as default for the company.
    ''' </summary>
    Public Function FindDefaultPriceGroup(ByVal CompanyCode As GBString, ByRef PriceGroup As GPriceGroup) As Boolean
        FindDefaultPriceGroup = MPriceGroup.FindDefaultPriceGroup(CompanyCode, PriceGroup)
    End Function

    ''' <summary>
    ''' Looks up a group by company, group type code and code.
    ''' </summary>
    Public Function FindGroup(ByVal CompanyCode As GBString, ByVal GroupType As GBString, ByVal Code As GBString, ByRef Group As GGroup) As Boolean
        FindGroup = MTicketGroup.FindGroup(CompanyCode, GroupType, Code, Group)
    End Function

    ''' <summary>
    ''' Looks up a group type by its code; GetLabel uses it for group labels.
    ''' </summary>
    Public Function FindGroupType(ByVal Code As GBString, ByRef GroupType As GGroupType) As Boolean
        FindGroupType = MTicketGroup.FindGroupType(Code, GroupType)
    End Function

    ''' <summary>
    ''' Looks up an info list by company and code.
    ''' </summary>
    Public Function FindInfoList(ByVal CompanyCode As GBString, ByVal Code As GBString, ByRef InfoList As GInfoList) As Boolean
        FindInfoList = MMoreInfo.FindInfoList(CompanyCode, Code, InfoList)
    End Function

    ''' <summary>
    ''' Loads the items of one info list.
    ''' </summary>
    Public Function FindInfoListItems(ByVal CompanyCode As GBString, ByVal infoListCode As GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        Return MMoreInfo.FindInfoListItems(CompanyCode, infoListCode, InfoListItems)
    End Function

    ''' <summary>
    ''' Starts the cursor over the items of InfoList.
    ''' </summary>
    Public Function FindFirstInfoListItem(ByVal InfoList As GInfoList, ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindFirstInfoListItem(InfoList, InfoListItem)
    End Function

    ''' <summary>
    ''' Continues the info list item cursor.
    ''' </summary>
    Public Function FindNextInfoListItem(ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindNextInfoListItem(InfoListItem)
    End Function

    ''' <summary>
    ''' Looks up one item of an info list by code.
    ''' </summary>
    Public Function FindInfoListItem(ByVal CompanyCode As GBString, ByVal InfoListCode As GBString, ByVal Code As GBString, ByRef InfoListItem As GInfoListItem) As Boolean
        Return MMoreInfo.FindInfoListItem(CompanyCode, InfoListCode, Code, InfoListItem)
    End Function

    ''' <summary>
    ''' Looks up a background for a printer type by company and code.
    ''' </summary>
    Public Function FindBackground(ByVal CompanyCode As GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBString, ByRef Background As GBackground) As Boolean
        Return MPrinting.FindBackground(CompanyCode, PrinterType_Code, Code, Background)
    End Function

    ''' <summary>
    ''' Looks up a loaded picture for a printer type by company and code.
    ''' </summary>
    Public Function FindPictureLoaded(ByVal CompanyCode As GBString, ByVal PrinterType_Code As Byte, ByVal Code As GBString, ByRef PictureLoaded As GPictureLoaded) As Boolean
        Return MPrinting.FindPictureLoaded(CompanyCode, PrinterType_Code, Code, PictureLoaded)
    End Function

    ''' <summary>
    ''' Old overload: CompanyCode is used for both the price group and the ticket.
    ''' </summary>
    <Obsolete>
    Public Function FindParamTicket(ByVal CompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TicketCode As GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean
        FindParamTicket = MTicket.FindParamTicket(CompanyCode, PriceGroupCode, CompanyCode, TicketCode, MinUnit, ParamTicket)
    End Function

    ''' <summary>
    ''' Looks up the ticket parameters of a ticket in a price group, each keyed by its own company.
    ''' </summary>
    Public Function FindParamTicket(ByVal PGCompanyCode As GBString, ByVal PriceGroupCode As GBString, ByVal TCompanyCode As GBString, ByVal TicketCode As GBString, ByVal MinUnit As Short, ByRef ParamTicket As GParamTicket) As Boolean
        FindParamTicket = MTicket.FindParamTicket(PGCompanyCode, PriceGroupCode, TCompanyCode, TicketCode, MinUnit, ParamTicket)
    End Function

    ''' <summary>
    ''' Old overload that always includes suppliers.
    ''' </summary>
    <Obsolete>
    Public Function ExtractAllTicket(ByVal CompanyCode As GBString) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.ExtractAllTicket(company, True)
    End Function

    ''' <summary>
    ''' Resolves the company and lets MTicket extract its tickets, with or without suppliers.
    ''' </summary>
    Public Function ExtractAllTicket(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean) As Boolean
        Dim company As GCompany = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then Return False
        Return MTicket.ExtractAllTicket(company, WithSuppliers)
    End Function


    ''' <summary>
    ''' Returns in TaxCode the code of the company's tax that has the given rate.
    ''' </summary>
    Public Function FindTaxCode(ByVal CompanyCode As GBString, ByVal RateTax As Double, ByRef TaxCode As GBString) As Boolean
        Return MPayment.FindTaxCode(CompanyCode, RateTax, TaxCode)
    End Function


    ''' <summary>
    ''' Gives the interval letters used by VB DateAdd and DateDiff for a reference unit. ERUNone
    ''' returns False; a value with no case returns True; in both cases Interval is left unchanged.
    ''' </summary>
    Public Function UnitRefInterval(ByVal RefUnit As ERefUnit, ByRef Interval As String) As Boolean

        UnitRefInterval = True

        Select Case RefUnit
            Case ERefUnit.ERUNone
                UnitRefInterval = False
            Case ERefUnit.ERUSecond
                Interval = "s"
            Case ERefUnit.ERUMinute
                Interval = "n"
            Case ERefUnit.ERUHour
                Interval = "h"
            Case ERefUnit.ERUDay
                Interval = "d"
            Case ERefUnit.ERUWeek
                ' Weeks use "ww" and minutes use "n", because "m" already stands for months.
                Interval = "ww"
            Case ERefUnit.ERUMonth
                Interval = "m"
            Case ERefUnit.ERUYear
                Interval = "yyyy"
        End Select

    End Function

    ''' <summary>
    ''' Starts the data layer: GBasic, GSafe and GDevice, the message file, the database, the
    ''' default company, currencies, printer types and optional components. Each step runs only if
    ''' all earlier ones succeeded. InitOK is set when every step succeeded; later calls then do nothing and return True.
    ''' </summary>
    Public Function Init() As Boolean
        ' The local result and service variables are not read further down in this method.
        Dim result As GBString = New GBString
        Dim service As GSafe.GService = New GSafe.GService
        Dim rs As GMDBResultSet = Nothing
        Dim DSN0 As New GDsn
        Dim sError As String = ""
        Dim ConfigProfile As New GBasic.GConfig
        Dim ok As Boolean = True
        Dim found As Boolean


        ' InitOK is set only at the end, so a failed run leaves it False and the next call runs
        ' every step again; after success, later calls return True at once.
        If Not InitOK Then

            ''
            '' G Basic Init
            ''
            Dim initModule As String = ""
            Dim initMessage As String = ""
            ' GBasic starts first because every later step uses its paths and error object.
            ok = GBasicGBGlobal_definst.GB.Init(True, initModule, initMessage)
            [Error] = GBasicGBGlobal_definst.GB.Error
            If ok Then
                ''
                '' G Safe Init
                ''
                ok = GSafeGSGlobal_definst.GSA.Init()
            End If
            ' GDevice is started only after GSafe succeeded.
            If ok Then
                ok = GDeviceGDevGlobal_definst.GDev.Init()
            End If

            If ok Then
                ' Settings are read from ini\GData.ini under the GBasic path.
                ConfigProfile.Init(GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "ini\GData.ini"))
            End If

            If ok Then
                ' sError receives the file name of the message table from the Database/Message
                ' key, not an error text.
                ok = ConfigProfile.ReadString("Database", "Message", "", sError, False)

                If Not ok Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GData.ini", Me.GetType().Name, MethodBase.GetCurrentMethod.Name)
                End If
                If ok Then
                    ' The message file is expected directly under G7Path.
                    ok = MMessage.Init(GBasicGBGlobal_definst.GB.G7Path & "\" & sError)
                    If Not ok Then
                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitClass) & " GData", Me.GetType().Name, MethodBase.GetCurrentMethod.Name)
                    End If
                End If
            End If

            If ok Then

                ' DSN is read from the Database/GData key; ConnectDB relies on it.
                ok = ConfigProfile.ReadString("Database", "GData", "", DSN, False)

                If ok Then
                    ' When no DSN of that name exists, one is created that points to DB\GData.MDB
                    ' under the GBasic path.
                    ok = DSN0.Find(DSN, 0)
                    If Not ok Then
                        DSN0.InitAccess(DSN, GBasicGBGlobal_definst.GB.ConcatDirectoryFile(GBasicGBGlobal_definst.GB.GPath, "DB\GData.MDB"))
                        ok = DSN0.AddNew(False)
                    End If
                    ''
                    '' Init MDB and MCNC to be able to GetInfo
                    ''
                    If ok Then ok = ConnectDB()

                    ' Connection failures and DSN creation failures report the same "GData.mdb"
                    ' init message.
                    If Not ok Then

                        GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GData.mdb", Me.GetType().Name, MethodBase.GetCurrentMethod.Name)
                    End If
                End If
            End If

            If ok Then
                ' Reads the company count, which may also set the default CompanyCode.
                ok = InitNumberOfCompany()
                If Not ok Then GBasicGBGlobal_definst.GB.ErrorInitMessage(GBasic.GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GData.mdb", Me.GetType().Name, MethodBase.GetCurrentMethod.Name)
            End If

            Dim c As GCompany
            If ok Then
                ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
                ''GConfig Init
                ''
                GMConfig.Find(GDConfig)
                ' The results of these currency lookups are not checked, so a missing currency
                ' does not stop Init.
                found = FindCurrency(GDConfig.MainCurrency_CompanyCode, GDConfig.MainCurrency_Code, MainCurrency)
                found = FindCurrency(GDConfig.MainCurrency_CompanyCode, New GBString("978"), EuroCurrency)

                c = New GCompany
                ' Uses the default CompanyCode; IsLongProductCode and SecondCurrency are set only
                ' when this company is found.
                If FindCompany(CompanyCode, c) Then
                    ' Long product codes depend on whether the company allows the "SDTAControl"
                    ' service.
                    _IsLongProductCode = c.Allow("SDTAControl")
                    If c.SecondCurrency_Code.Value <> "" Then
                        SecondCurrency = New GCurrency
                        ' SecondCurrency is created only here, so it stays Nothing when the
                        ' company has no second currency code.
                        found = FindCurrency(c.SecondCurrency_CompanyCode, c.SecondCurrency_Code, SecondCurrency)
                    End If
                End If
            End If

            If ok Then
                ' Rebuilds the PrinterType table from the device list on every successful start.
                ok = InitPrinterType()
                If Not ok Then
                    GBasicGBGlobal_definst.GB.ErrorInitMessage("Impossible d'initialiser les Printer type ", Me.GetType().Name, MethodBase.GetCurrentMethod.Name)
                End If
            End If

            If ok Then
                ' Contract components are created after ConnectDB has run, so ConnectDB here finds
                ' them still Nothing and only later reconnects reach them.
                ok = InitGDCComponents()
            End If

            If ok Then
                Dim sSQL As String

                ' Reads the stored last update date from GESKI.
                sSQL = "SELECT LastUpdateDate FROM Geski"

                Dim nbr As Integer
                ok = ExecuteQueryWithResult(sSQL, rs, nbr)
                If ok Then
                    ' A null column falls back to the current time.
                    If Not IsDBNull(rs.rdoColumns("LastUpdateDate").Value) Then
                        LastUpdateDate.Value = CDate(rs.rdoColumns("LastUpdateDate").Value)
                    Else
                        LastUpdateDate.Value = Now()
                    End If
                End If
            End If

            ' Cancel supports are refreshed once when GDevice flags them, and the flag is cleared.
            If ok And GDevice.GDSupport.CancelSupportsNeedToBeUpdated Then
                GPrintSupport.UpdateCancelSupports()
                GDevice.GDSupport.CancelSupportsNeedToBeUpdated = False
            End If

            If ok Then
                ' A file named UpdateSL under the GBasic path asks for system labels in the new
                ' language. It is deleted before the update, so the update runs on one start only.
                Dim fullPathSL As String = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GPath, "UpdateSL")
                If System.IO.File.Exists(fullPathSL) Then
                    System.IO.File.Delete(fullPathSL)
                    UpdateSystemLabelsWhenLanguageHasChanged()
                End If
                ' A file named UpdateAP likewise asks once for action pads to be imported from the
                ' model for every company.
                Dim fullPathAP As String = System.IO.Path.Combine(GBasicGBGlobal_definst.GB.GPath, "UpdateAP")
                If System.IO.File.Exists(fullPathAP) Then
                    System.IO.File.Delete(fullPathAP)
                    ImportActionPadsFromModelForAllCompanies()
                End If
            End If
            If ok Then
                ' The shared path is set last, after the database is available for the site
                ' profile lookup.
                InitGSharedPath()
            End If
            InitOK = ok
        End If

        Init = ok

    End Function

    Public Sub InitGSharedPath()
        ' Starts from the path GBasicCS.GG7 currently holds; the cash desk's site profile may
        ' override it below.
        GSharedPath = GBasicCS.GG7.GetGSharedPath()
        ' With no profile for the current cash desk, GSharedPath keeps the GG7 value.
        Dim currentProfile As GSiteProfile = GSiteProfile.FindProfileOfCurrentCashDesk()
        If currentProfile IsNot Nothing Then
            Dim profilePath As String
            ' An empty SharedDataPath in the profile means the GBasic path is used.
            If Not String.IsNullOrEmpty(currentProfile.SharedDataPath) Then
                profilePath = currentProfile.SharedDataPath
            Else
                profilePath = GBasicGBGlobal_definst.GB.GPath
            End If

            ' GG7 is updated only when the path changes, and the service pack folder is then
            ' created under the new path.
            If profilePath <> GSharedPath Then
                GBasicCS.GG7.SetGSharedPath(profilePath)
                GSharedPath = profilePath
                ' Errors while creating the folder are caught and ignored, so they never stop
                ' Init.
                Try
                    IO.Directory.CreateDirectory(GBasicCS.GG7.GetServicePackFolder())
                Catch ex As Exception
                End Try
            End If
        End If
    End Sub


    ''' <summary>
    ''' Creates the optional contract components by reflection, keeps those whose IsAllowed is True
    ''' and initialises them. A component that is missing or not allowed is set to Nothing, so every
    ''' user of GDCB, GDCRide, GDCBedDay, GDCReservation and GDCComm must handle Nothing. Stops at the first
    ''' Init failure; the components after it are not created.
    ''' </summary>
    Private Function InitGDCComponents() As Boolean
        Dim ok As Boolean = True


        If ok Then
            ' Loads the class GDCBlock.GGDCBlock; the other components follow the same
            ' assembly-and-class naming.
            GDCB = CreateInstanceObject("GDCBlock", "GGDCBlock")
        End If
        ' A component that loaded but is not allowed is dropped, so it is never initialised.
        If GDCB IsNot Nothing AndAlso GDCB.IsAllowed Then
            ' If this Init fails, ok becomes False and none of the following components are
            ' created.
            ok = GDCB.Init
        Else
            GDCB = Nothing
        End If

        If ok Then
            GDCRide = CreateInstanceObject("GDCRide", "GGDCRide")
            If GDCRide IsNot Nothing AndAlso GDCRide.IsAllowed Then
                ok = GDCRide.Init
            Else
                GDCRide = Nothing
            End If
        End If

        If ok Then
            GDCBedDay = CreateInstanceObject("GDCBedDay", "GGDCBedDay")
            If GDCBedDay IsNot Nothing AndAlso GDCBedDay.IsAllowed Then
                ok = GDCBedDay.Init
            Else
                GDCBedDay = Nothing
            End If
        End If

        If ok Then
            GDCReservation = CreateInstanceObject("GDCReservation", "GGDCReservation")
            If GDCReservation IsNot Nothing AndAlso GDCReservation.IsAllowed Then
                ok = GDCReservation.Init
            Else
                GDCReservation = Nothing
            End If
        End If

        If ok Then
            GDCComm = CreateInstanceObject("GDCComm", "GGDCComm")
            If GDCComm IsNot Nothing AndAlso GDCComm.IsAllowed Then
                ok = GDCComm.Init
            Else
                GDCComm = Nothing
            End If
        End If

        Return ok

    End Function

    ''' <summary>
    ''' Loads an assembly by name and creates assemblyString.className in it, ignoring case. A load
    ''' failure shows a message box and returns Nothing; a missing class also gives Nothing from
    ''' CreateInstance.
    ''' </summary>
    Friend Shared Function CreateInstanceObject(ByVal assemblyString As String, ByVal classeName As String) As Object

        Dim loadedAssembly As System.Reflection.Assembly
        Try
            loadedAssembly = System.Reflection.Assembly.Load(assemblyString)
        Catch
            MsgBox("Erreur LoadAssembly " & assemblyString)
            Return Nothing
        End Try

        ' Example: ("GDCRide", "GGDCRide") creates the type GDCRide.GGDCRide with its
        ' parameterless constructor.
        Return loadedAssembly.CreateInstance(assemblyString & "." & classeName, True)

    End Function


    Private Function InitNumberOfCompany() As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim found As Boolean
        Dim sSQL As String

        ' Codes are trimmed in SQL, so padded codes become usable keys.
        sSQL = "SELECT ltrim(rtrim(Code)) as ECode FROM Company "

        found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)

        If found Then
            ' The row count of the query is the number of companies.
            NumberOfCompany = Nbr
            ' With exactly one company, its code becomes the default CompanyCode; with several,
            ' the default stays as it was.
            If Nbr = 1 Then
                CompanyCode.Value = rs.rdoColumns("ECode").Value
            End If
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        ' Returns whether the query ran, not whether any company exists.
        InitNumberOfCompany = found

    End Function

    Private Function InitPrinterType() As Boolean
        Dim sSQL As String
        Dim PTs() As GDevice.GPrinterType
        Dim iPt As GDevice.GPrinterType
        Dim prt As GPrinterType

        ' Empties PrinterType before the reload; a failure here stops the method before any
        ' insert.
        sSQL = "DELETE  FROM PrinterType "
        InitPrinterType = MDB.ExecuteQuery(sSQL)
        If Not InitPrinterType Then
            Exit Function
        End If

        ' The rows come from GDevice's list of printer types.
        PTs = GDevice.GPrinterType.GetAllPrinterTypes(False)

        For Each iPt In PTs
            prt = New GPrinterType(iPt)
            ' Stops at the first failed insert, leaving only the rows added so far.
            InitPrinterType = prt.AddNew(True)
            If Not InitPrinterType Then
                Exit Function
            End If
        Next

        ' Returns True also when the device list is empty.
        InitPrinterType = True

    End Function


    ''' <summary>
    ''' Returns the code and company of the system info list of the given type, as GMMoreInfo
    ''' defines it.
    ''' </summary>
    Public Function GetSystemInfoList(ByVal Type As GDeclaration.EInfoListType) As GCodeAndCompany
        Return GMMoreInfo.GetSystemInfoList(Type)
    End Function

    ''' <summary>
    ''' This private enum has the same name as GDeclaration.EInfoListType, which is why
    ''' GetSystemInfoList names the GDeclaration type in full.
    ''' </summary>
    Private Enum EInfoListType
        EStandard
        ESysNationality
        ESYsSaleDiscount
        ESysContractCustomerType
        ESysDateOfPayment
        ESysDateOfPaymentType
        ESysBillingPeriod
        ESysClientType
    End Enum

    ''' <summary>
    ''' Maps a group type to its stored code of at most five characters. AddNewGroupType and
    ''' GetGroupFromTicket callers rely on these codes; a value with no case returns Nothing.
    ''' </summary>
    Public Function GetGroupTypeCode(ByVal Type As EGroupTypeCode) As GBString

        Select Case Type
            Case EGroupTypeCode.EGTCBED
                GetGroupTypeCode = New GBString("BED")
            Case EGroupTypeCode.EGTCBlock
                GetGroupTypeCode = New GBString("BLOCK")
            Case EGroupTypeCode.EGTCCommission
                GetGroupTypeCode = New GBString("COMM")
            Case EGroupTypeCode.EGTCCOMPT
                GetGroupTypeCode = New GBString("COMPT")
            Case EGroupTypeCode.EGTCInvoice
                GetGroupTypeCode = New GBString("FACTU")
            Case EGroupTypeCode.EGTCGEO
                GetGroupTypeCode = New GBString("GEO")
            Case EGroupTypeCode.EGTCReloading
                GetGroupTypeCode = New GBString("RELOA")
            Case EGroupTypeCode.EGTCSector
                GetGroupTypeCode = New GBString("SECTO")
            Case EGroupTypeCode.EGTCSTAT
                GetGroupTypeCode = New GBString("STAT")
            Case EGroupTypeCode.EGTCTARIF
                GetGroupTypeCode = New GBString("TARIF")
            Case EGroupTypeCode.EGTCTYPE
                GetGroupTypeCode = New GBString("TYPE")
            Case EGroupTypeCode.EGTCReservation
                GetGroupTypeCode = New GBString("RESER")
            Case EGroupTypeCode.EGTCPayLater
                GetGroupTypeCode = New GBString("PAYLT")
            Case EGroupTypeCode.EGTCLoyalMileDeb
                GetGroupTypeCode = New GBString("LOMID")
            Case EGroupTypeCode.EGTCContingent
                GetGroupTypeCode = New GBString("CNTGT")
        End Select

    End Function


    Public Function ConnectDB() As Boolean
        Dim ok As Boolean = True

        ' Each call creates a new GMDB and replaces the old one; DisconnectDB is the call that
        ' disposes a connection.
        MDB = New GMDB
        ' The connection is opened with the DSN read by Init.
        ok = MDB.Init(DSN)

        ' Each loaded component opens its own connection; components that are Nothing are skipped,
        ' and the first failure stops the later steps.
        If ok And GGlobal.GDI.GDCB IsNot Nothing Then
            ok = GGlobal.GDI.GDCB.ConnectDB
        End If
        If ok And GGlobal.GDI.GDCRide IsNot Nothing Then
            ok = GGlobal.GDI.GDCRide.ConnectDB
        End If
        If ok And GGlobal.GDI.GDCBedDay IsNot Nothing Then
            ok = GGlobal.GDI.GDCBedDay.ConnectDB
        End If
        If ok And GGlobal.GDI.GDCReservation IsNot Nothing Then
            ok = GGlobal.GDI.GDCReservation.ConnectDB
        End If
        If ok And GGlobal.GDI.GDCComm IsNot Nothing Then
            ok = GGlobal.GDI.GDCComm.ConnectDB
        End If
        If ok Then
            ' GSafe and GDevice reconnect last, in that order.
            ok = GSafeGSGlobal_definst.GSA.ConnectDB
        End If
        If ok Then
            ok = GDeviceGDevGlobal_definst.GDev.ConnectDB
        End If

        Return ok

    End Function

    Public Sub DisconnectDB()
        ' Caches are cleared first so that nothing read through the old connection is reused after
        ' a reconnect.
        GDataProxy.Reset()
        GPrintSupport.ResetCache()
        GViewSupport.ResetCache()
        ' After this, MDB is Nothing and every wrapper that uses it fails until ConnectDB runs
        ' again.
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing


        ' Each loaded component closes its own connection; components that are Nothing are
        ' skipped.
        If Not GGlobal.GDI.GDCB Is Nothing Then
            GGlobal.GDI.GDCB.DisconnectDB()
        End If
        If Not GGlobal.GDI.GDCRide Is Nothing Then
            GGlobal.GDI.GDCRide.DisconnectDB()
        End If
        If Not GGlobal.GDI.GDCBedDay Is Nothing Then
            GGlobal.GDI.GDCBedDay.DisconnectDB()
        End If
        If Not GGlobal.GDI.GDCReservation Is Nothing Then
            GGlobal.GDI.GDCReservation.DisconnectDB()
        End If
        If Not GGlobal.GDI.GDCComm Is Nothing Then
            GGlobal.GDI.GDCComm.DisconnectDB()
        End If

        ' GSafe and GDevice are disconnected without checking a result.
        GSafeGSGlobal_definst.GSA.DisconnectDB()
        GDeviceGDevGlobal_definst.GDev.DisconnectDB()


    End Sub

    Private Sub Class_Initialize_Renamed()

        ' The message object is shared with GGlobal, so messages loaded by Init are seen through
        ' both names.
        GGlobal.MMessage = New GBasic.GMMessage
        MMessage = GGlobal.MMessage

        ''
        '' Init all GData components
        ''
        MCompany = New GMCompany
        ' One manager per data area; the wrapper methods of this class forward to these objects
        ' and the cursor state lives inside them.
        MContractCustomer = New GMContractCustomer
        MPayment = New GMPayment
        MTicket = New GMTicket
        MCashier = New GMCashier
        MPrinting = New GMPrinting
        MCashDesk = New GMCashDesk
        MPlanning = New GMPlanning
        MPriceGroup = New GMPriceGroup
        MTicketGroup = New GMTicketGroup
        MMoreInfo = New GMMoreInfo
        MActionPad = New GMActionPad
        MDataPresentation = New GMDataPresentation

        MPaylaterLinearContract = New GMPaylaterLinearContract
        MPaylaterNoLinearContract = New GMPaylaterNoLinearContract

        ' These fields are created empty here so that code can set their Value without testing for
        ' Nothing. SecondCurrency is not in this list.
        MainCurrency = New GCurrency
        EuroCurrency = New GCurrency
        CompanyCode = New GBString
        CompanyToEdit = New GBString
        UserToEdit = New GBString
        CashDeskToEdit = New GBString
        CashDeskModelToEdit = New GBString
        TicketToEdit = New GTicket
        MainTicketToEdit = New GTicket
        StartValidityDateToEdit = New GBDate
        StopValidityDateToEdit = New GBDate
        AccountingDateToEdit = New GBDate
        ContractCustomerToEdit = New GBString
        PriceGroupToEdit = New GBString
        VoucherToEdit = New GBString
        LastUpdateDate = New GBDate
        ClientNameToEdit = New GBasic.GBString
        ClientSurnameToEdit = New GBasic.GBString
        CardNumberToEdit = New GBasic.GBString
        CardGroupLabelToEdit = New GBasic.GBString
        ClientGuaranteeTypeToEdit = New GBasic.GBString
        ClientGuaranteeToEdit = New GBasic.GBString
        ClientTypeListToEdit = New GBasic.GBString
        ClientAddress1ToEdit = New GBasic.GBString
        ClientAddress2ToEdit = New GBasic.GBString
        ClientAddress3ToEdit = New GBasic.GBString
        ClientAddress4ToEdit = New GBasic.GBString
        ClientCityToEdit = New GBasic.GBString
        ClientZipCodeToEdit = New GBasic.GBString
        ClientBirthDateToEdit = New GBDate
        ClientTitleToEdit = New GBasic.GBString
        ClientNationalityToEdit = New GBasic.GBString
        ClientCountryToEdit = New GBasic.GBString
        LoyaltyCardCreationToEdit = New GBasic.GBDate
        LoyaltyCardDeliveryToEdit = New GBasic.GBDate
        LoyaltyCardExpirationToEdit = New GBasic.GBDate
        LoyaltyContractCodeToEdit = New GBasic.GBString
        LoyaltyContractLabelToEdit = New GBasic.GBString

    End Sub


    ''' <summary>
    ''' The constructor only creates objects; no database work happens until Init.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' Chooses between inserting system rows and updating the labels of rows that already exist.
    ''' </summary>
    Private Enum CreateDataModeEnum
        AddNew = 0
        UpdateLabelOnly = 1
    End Enum

    ''' <summary>
    ''' Creates the system reference data, in this order: reference infos, group types, cash desk
    ''' types with their profiles, then services.
    ''' </summary>
    Public Sub InitCompanies()
        AddAllRefInfos()
        AddAllGroupTypes(CreateDataModeEnum.AddNew)
        AddAllCashDeskTypes(CreateDataModeEnum.AddNew)
        GServiceDef.AddAllServices(GServiceDef.CreateServiceModeEnum.AddNew)
    End Sub

    ''' <summary>
    ''' Rewrites system labels in the current message language. RefInfo rows are deleted and
    ''' inserted again because AddAllRefInfos can only insert; the other kinds update their labels
    ''' in place.
    ''' </summary>
    Public Function UpdateSystemLabelsWhenLanguageHasChanged() As Boolean
        Dim sSQL As String = "DELETE FROM RefInfo"
        ' If the delete fails, nothing else is changed and False is returned.
        If Not MDB.ExecuteQuery(sSQL) Then Return False
        AddAllRefInfos()
        AddAllGroupTypes(CreateDataModeEnum.UpdateLabelOnly)
        AddAllCashDeskTypes(CreateDataModeEnum.UpdateLabelOnly)
        GServiceDef.AddAllServices(GServiceDef.CreateServiceModeEnum.UpdateLabelOnly)
        Return True
    End Function

    ''' <summary>
    ''' Forwards to GServiceDef.Repair and returns its answer.
    ''' </summary>
    Public Function RepairServices() As Boolean
        Return GServiceDef.Repair()
    End Function

    ''' <summary>
    ''' Creates or relabels each system group type; the third argument sets Exclusive, which is True
    ''' only for COMPT, TYPE, SECTO and CNTGT. Results are ignored, so one failure does not stop the
    ''' rest.
    ''' </summary>
    Private Sub AddAllGroupTypes(ByVal mode As CreateDataModeEnum)
        AddNewGroupType(mode, EGroupTypeCode.EGTCCOMPT, True)
        AddNewGroupType(mode, EGroupTypeCode.EGTCGEO, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCSTAT, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCTYPE, True)
        AddNewGroupType(mode, EGroupTypeCode.EGTCTARIF, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCBED, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCInvoice, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCSector, True)
        AddNewGroupType(mode, EGroupTypeCode.EGTCBlock, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCReservation, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCCommission, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCReloading, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCPayLater, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCLoyalMileDeb, False)
        AddNewGroupType(mode, EGroupTypeCode.EGTCContingent, True)
    End Sub

    ''' <summary>
    ''' Creates or relabels the six system cash desk types; each label is the message of
    ''' MyDomainCashDeskType numbered by the ECNCCashDeskType value.
    ''' </summary>
    Private Sub AddAllCashDeskTypes(ByVal mode As CreateDataModeEnum)
        AddNewCashDeskType(mode, "0-CEN", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTCentral)))
        AddNewCashDeskType(mode, "1-AUX", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTAuxCentral)))
        AddNewCashDeskType(mode, "2-INT", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTInterCentral)))
        AddNewCashDeskType(mode, "3-AIC", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTAuxInterCentral)))
        AddNewCashDeskType(mode, "4-CDK", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTCashDesk)))
        AddNewCashDeskType(mode, "5-SMC", MMessage.FindMessage(MyDomainCashDeskType, CInt(ECNCCashDeskType.ECNCCDTSlotMachine)))
    End Sub

    ''' <summary>
    ''' Builds the collection of basic service codes, each added with the same string as item and
    ''' key.
    ''' </summary>
    Friend Function SetBasicServices() As GCollectionString
        Dim services As New GCollectionString
        services.Add("SAdjustment", "SAdjustment")
        services.Add("SAdjSubstractSale", "SAdjSubstractSale")
        services.Add("SAdjSubstractCancel", "SAdjSubstractCancel")
        services.Add("SAdjUpdateDate", "SAdjUpdateDate")
        services.Add("STransmission", "STransmission")
        services.Add("STConfiguration", "STConfiguration")
        services.Add("STConfigurationUpd", "STConfigurationUpd")
        services.Add("STSendGD", "STSendGD")
        services.Add("STSendAD", "STSendAD")
        services.Add("STSendSale", "STSendSale")
        services.Add("STSendDevice", "STSendDevice")
        services.Add("STReceptGD", "STReceptGD")
        services.Add("STReceptAD", "STReceptAD")
        services.Add("STReceptSale", "STReceptSale")
        services.Add("STReceptDevice", "STReceptDevice")
        services.Add("STScrub", "STScrub")
        services.Add("STPlanning", "STPlanning")
        services.Add("STUseUserModels", "STUseUserModels")
        services.Add("STSendSupervFiles", "STSendSupervFiles")
        services.Add("SAccount", "SAccount")
        services.Add("SAValidateDay", "SAValidateDay")
        services.Add("SALoadUnLoad", "SALoadUnLoad")
        services.Add("SAReportAcc", "SAReportAcc")
        services.Add("SAReportStat", "SAReportStat")
        services.Add("SAUpdateMoreInfo", "SAUpdateMoreInfo")
        services.Add("SDeviceConfiguration", "SDeviceConfiguration")
        services.Add("SDeviceConfigurationUpd", "SDeviceConfigurationUpd")
        services.Add("SSale", "SSale")
        services.Add("SSSaleConfiguration", "SSSaleConfiguration")
        services.Add("SSCashDeskModelConfigurationUpd", "SSCashDeskModelConfigurationUpd")
        services.Add("SSUserConfigurationUpd", "SSUserConfigurationUpd")
        services.Add("SSCashDeskConfigurationUpd", "SSCashDeskConfigurationUpd")
        services.Add("SSCancel", "SSCancel")
        services.Add("SSValidityDate", "SSValidityDate")
        services.Add("SSPriceGroup", "SSPriceGroup")
        services.Add("SSSaleToContractCustomer", "SSSaleToContractCustomer")
        services.Add("SSAdjustPayment", "SSAdjustPayment")
        services.Add("SSAdjustContractCustomer", "SSAdjustContractCustomer")
        services.Add("SSReport", "SSReport")
        services.Add("SSRCashState", "SSRCashState")
        services.Add("SSRSaleBook", "SSRSaleBook")
        services.Add("SSRTermBook", "SSRTermBook")
        services.Add("SSRCancelBook", "SSRCancelBook")
        services.Add("SSRFreeBook", "SSRFreeBook")
        services.Add("SSRHistoryBook", "SSRHistoryBook")
        services.Add("SSRPaymentList", "SSRPaymentList")
        services.Add("SSRRecycledDataCarriers", "SSRRecycledDataCarriers")
        services.Add("SSRTermList", "SSRTermList")
        services.Add("SSRDefects", "SSRDefects")
        services.Add("SSRBalance", "SSRBalance")
        services.Add("SSRAttribute", "SSRAttribute")
        services.Add("SSNegativeTariff", "SSNegativeTariff")
        services.Add("SSLinkTicketQuantity", "SSLinkTicketQuantity")
        services.Add("SSLinkTicketManualPrice", "SSLinkTicketManualPrice")
        services.Add("SSEraseRecycle", "SSEraseRecycle")
        services.Add("SSDeposit", "SSDeposit")
        services.Add("SSAutoPrint", "SSAutoPrint")
        services.Add("SSValidityDateOutOfSeason", "SSValidityDateOutOfSeason")
        services.Add("SSChangeAccountDate", "SSChangeAccountDate")
        services.Add("SSRefund", "SSRefund")
        services.Add("SSRefundPartial", "SSRefundPartial")
        services.Add("SSCancelByCard", "SSCancelByCard")
        services.Add("SSDuplicateOnDemand", "SSDuplicateOnDemand")
        services.Add("SNewCashDesk", "SNewCashDesk")
        services.Add("SGeneralData", "SGeneralData")
        services.Add("SGDCompany", "SGDCompany")
        services.Add("SGDCompanyUpd", "SGDCompanyUpd")
        services.Add("SGDProfile", "SGDProfile")
        services.Add("SGDProfileUpd", "SGDProfileUpd")
        services.Add("SGDUser", "SGDUser")
        services.Add("SGDUserUpd", "SGDUserUpd")
        services.Add("SGDPriceCalendar", "SGDPriceCalendar")
        services.Add("SGDPriceCalendarUpd", "SGDPriceCalendarUpd")
        services.Add("SGDSaleCalendar", "SGDSaleCalendar")
        services.Add("SGDSaleCalendarUpd", "SGDSaleCalendarUpd")
        services.Add("SGDActivityCalendar", "SGDActivityCalendar")
        services.Add("SGDActivityCalendarUpd", "SGDActivityCalendarUpd")
        services.Add("SGDDayCodeCalendar", "SGDDayCodeCalendar")
        services.Add("SGDDayCodeCalendarUpd", "SGDDayCodeCalendarUpd")
        services.Add("SGDTax", "SGDTax")
        services.Add("SGDTaxUpd", "SGDTaxUpd")
        services.Add("SGDCurrency", "SGDCurrency")
        services.Add("SGDCurrencyUpd", "SGDCurrencyUpd")
        services.Add("SGDRate", "SGDRate")
        services.Add("SGDRateUpd", "SGDRateUpd")
        services.Add("SGDPaymentType", "SGDPaymentType")
        services.Add("SGDPaymentTypeUpd", "SGDPaymentTypeUpd")
        services.Add("SGDConfiguration", "SGDConfiguration")
        services.Add("SGDConfigurationUpd", "SGDConfigurationUpd")
        services.Add("SGDCashDesk", "SGDCashDesk")
        services.Add("SGDCashDeskUpd", "SGDCashDeskUpd")
        services.Add("SGDCashDeskModel", "SGDCashDeskModel")
        services.Add("SGDCashDeskModelUpd", "SGDCashDeskModelUpd")
        services.Add("SGDProductType", "SGDProductType")
        services.Add("SGDProductTypeUpd", "SGDProductTypeUpd")
        services.Add("SGDCustomerType", "SGDCustomerType")
        services.Add("SGDCustomerTypeUpd", "SGDCustomerTypeUpd")
        services.Add("SGDUnit", "SGDUnit")
        services.Add("SGDUnitUpd", "SGDUnitUpd")
        services.Add("SGDInfoList", "SGDInfoList")
        services.Add("SGDInfoListUpd", "SGDInfoListUpd")
        services.Add("SGDMoreInfo", "SGDMoreInfo")
        services.Add("SGDMoreInfoUpd", "SGDMoreInfoUpd")
        services.Add("SGDTicket", "SGDTicket")
        services.Add("SGDTicketUpd", "SGDTicketUpd")
        services.Add("SGDTicketGroup", "SGDTicketGroup")
        services.Add("SGDTicketGroupUpd", "SGDTicketGroupUpd")
        services.Add("SGDPriceGroup", "SGDPriceGroup")
        services.Add("SGDPriceGroupUpd", "SGDPriceGroupUpd")
        services.Add("SGDParamTicket", "SGDParamTicket")
        services.Add("SGDParamTicketUpd", "SGDParamTicketUpd")
        services.Add("SGDSupport", "SGDSupport")
        services.Add("SGDSupportUpd", "SGDSupportUpd")
        services.Add("SGDBackground", "SGDBackground")
        services.Add("SGDBackgroundUpd", "SGDBackgroundUpd")
        services.Add("SGDPrintingFormat", "SGDPrintingFormat")
        services.Add("SGDPrintingFormatUpd", "SGDPrintingFormatUpd")
        services.Add("SGDReceipt", "SGDReceipt")
        services.Add("SGDReceiptUpd", "SGDReceiptUpd")
        services.Add("SGDDuplicata", "SGDDuplicata")
        services.Add("SGDDuplicataUpd", "SGDDuplicataUpd")
        services.Add("SGDContractCustomer", "SGDContractCustomer")
        services.Add("SGDContractCustomerUpd", "SGDContractCustomerUpd")
        services.Add("SGDStandardContract", "SGDStandardContract")
        services.Add("SGDStandardContractUpd", "SGDStandardContractUpd")
        services.Add("SGDAdvert", "SGDAdvert")
        services.Add("SGDAdvertUpd", "SGDAdvertUpd")
        services.Add("SGDPictureLoaded", "SGDPictureLoaded")
        services.Add("SGDPictureLoadedUpd", "SGDPictureLoadedUpd")
        services.Add("SGDShowCalendar", "SGDShowCalendar")
        services.Add("SGDShowCalendarUpd", "SGDShowCalendarUpd")
        services.Add("SGDIban", "SGDIban")
        services.Add("SGDIbanUpd", "SGDIbanUpd")
        services.Add("SGDSupportType", "SGDSupportType")
        services.Add("SGDSupportTypeUpd", "SGDSupportTypeUpd")
        services.Add("SCashDeskInventory", "SCashDeskInventory")
        services.Add("SCDIDataPresentation", "SCDIDataPresentation")
        services.Add("SCDIDataPresentationUpdate", "SCDIDataPresentationUpdate")
        services.Add("SCDIActionPad", "SCDIActionPad")
        services.Add("SCDIActionPadUpdate", "SCDIActionPadUpdate")
        services.Add("SCDIPreference", "SCDIPreference")
        services.Add("SCDIPreferenceUpdate", "SCDIPreferenceUpdate")
        services.Add("SCDICashDeskCustomize", "SCDICashDeskCustomize")
        services.Add("SSRecyclePermission", "SSRecyclePermission")
        services.Add("SSManualCashDrawer", "SSManualCashDrawer")
        services.Add("SSBlockUnblock", "SSBlockUnblock")
        services.Add("SSUnblock", "SSUnblock")

        services.Add("SGDSiteProfile", "SGDSiteProfile")
        services.Add("SGDSiteProfileUpd", "SGDSiteProfileUpd")
        Return services
    End Function

    ''' <summary>
    ''' One system reference info: a code and its value type.
    ''' </summary>
    Private Structure TRefInfo
        Public Code As EInfoCode
        Public Type As ERefInfoType
        Public Sub New(ByVal code As EInfoCode, ByVal type As ERefInfoType)
            Me.Code = code
            Me.Type = type
        End Sub
        ''' <summary>
        ''' A code given without a type is stored as text.
        ''' </summary>
        Public Sub New(ByVal code As EInfoCode)
            Me.Code = code
            Me.Type = ERefInfoType.ERITText
        End Sub
    End Structure

    Private Sub AddAllRefInfos()
        ' The order of this list is the order in which the rows are inserted.
        For Each pi As TRefInfo In New TRefInfo() _
         {New TRefInfo(EInfoCode.EICCompanyCode),
          New TRefInfo(EInfoCode.EICCompanyName),
          New TRefInfo(EInfoCode.EICUserCode),
          New TRefInfo(EInfoCode.EICUserName),
          New TRefInfo(EInfoCode.EICCashDeskCode),
          New TRefInfo(EInfoCode.EICCashDeskLabel),
          New TRefInfo(EInfoCode.EICCashDeskModelCode),
          New TRefInfo(EInfoCode.EICCashDeskModelLabel),
          New TRefInfo(EInfoCode.EICTicketCode),
          New TRefInfo(EInfoCode.EICTicketLabel),
          New TRefInfo(EInfoCode.EICCustomerType),
          New TRefInfo(EInfoCode.EICCustomerTypeLabel),
          New TRefInfo(EInfoCode.EICTicketType),
          New TRefInfo(EInfoCode.EICUnitTicket),
          New TRefInfo(EInfoCode.EICUseTicket, ERefInfoType.ERITNumber),
          New TRefInfo(EInfoCode.EICSaleQuantity, ERefInfoType.ERITNumber),
          New TRefInfo(EInfoCode.EICNumTicket),
          New TRefInfo(EInfoCode.EICAmount, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICStartValidityDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICStopValidityDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICAccountingDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICCurrentDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICCurrentHour, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICDayCode),
          New TRefInfo(EInfoCode.EICTransactionAmount, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICPaymentType),
          New TRefInfo(EInfoCode.EICTransactionAmountEURO, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICPaymentAmount, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICTax, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICEuroTicketPrice, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICContractCusTomerCode),
          New TRefInfo(EInfoCode.EICStartSeasonDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICEndSeasonDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICContractCustomerName),
          New TRefInfo(EInfoCode.EICUnitLabel),
          New TRefInfo(EInfoCode.EICProductTypeLabel),
          New TRefInfo(EInfoCode.EICPrintingDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICCurPaymentAmount, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICPriceGroupCode),
          New TRefInfo(EInfoCode.EICPriceGroupLabel),
          New TRefInfo(EInfoCode.EICNumControlTicket),
          New TRefInfo(EInfoCode.EICVoucher),
          New TRefInfo(EInfoCode.EICBarCodeAlrilia, ERefInfoType.ERITBarCode),
          New TRefInfo(EInfoCode.EICTicketWithTVA),
          New TRefInfo(EInfoCode.EICQuantityWithTVA, ERefInfoType.ERITNumber),
          New TRefInfo(EInfoCode.EICAmountWithTVA),
          New TRefInfo(EInfoCode.EICAmountEUROWithTVA),
          New TRefInfo(EInfoCode.EICTicketWithoutTVA),
          New TRefInfo(EInfoCode.EICQuantityWithoutTVA, ERefInfoType.ERITNumber),
          New TRefInfo(EInfoCode.EICAmountWithoutTVA),
          New TRefInfo(EInfoCode.EICAmountEUROWithoutTVA),
          New TRefInfo(EInfoCode.EICTaxRate, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICSubTotalTaxAmount),
          New TRefInfo(EInfoCode.EICSubTotalTaxAmountEURO),
          New TRefInfo(EInfoCode.EICSiretCode),
          New TRefInfo(EInfoCode.EICPhotoClient, ERefInfoType.ERITPhoto),
          New TRefInfo(EInfoCode.EICClientCode),
          New TRefInfo(EInfoCode.EICClientName),
          New TRefInfo(EInfoCode.EICClientSurname),
          New TRefInfo(EInfoCode.EICMainTicket),
          New TRefInfo(EInfoCode.EICNumCard, ERefInfoType.ERITBarCode),
          New TRefInfo(EInfoCode.EICCardGroupLabel),
          New TRefInfo(EInfoCode.EICLoyaltyContractCode),
          New TRefInfo(EInfoCode.EICLoyaltyContractLabel),
          New TRefInfo(EInfoCode.EICLoyaltyCardCreation),
          New TRefInfo(EInfoCode.EICLoyaltyCardDelivery),
          New TRefInfo(EInfoCode.EICLoyaltyCardExpiration),
          New TRefInfo(EInfoCode.EICClientGuaranteeTypeToEdit),
          New TRefInfo(EInfoCode.EICClientGuaranteeToEdit),
          New TRefInfo(EInfoCode.EICClientTypeListToEdit),
          New TRefInfo(EInfoCode.EICNumMainControlTicket),
          New TRefInfo(EInfoCode.EICTicketTaxRate),
          New TRefInfo(EInfoCode.EICProductUnitPriceTaxIncluded),
          New TRefInfo(EInfoCode.EICProductUnitPriceTaxAmount),
          New TRefInfo(EInfoCode.EICProductUnitPriceTaxFree),
          New TRefInfo(EInfoCode.EICValidity),
          New TRefInfo(EInfoCode.EICValidityLabel),
          New TRefInfo(EInfoCode.EICB2BAddress1),
          New TRefInfo(EInfoCode.EICB2BAddress2),
          New TRefInfo(EInfoCode.EICB2BAddress3),
          New TRefInfo(EInfoCode.EICB2BCity),
          New TRefInfo(EInfoCode.EICB2BZipCode),
          New TRefInfo(EInfoCode.EICB2BCountry),
          New TRefInfo(EInfoCode.EICB2CAddress1),
          New TRefInfo(EInfoCode.EICB2CAddress2),
          New TRefInfo(EInfoCode.EICB2CAddress3),
          New TRefInfo(EInfoCode.EICB2CAddress4),
          New TRefInfo(EInfoCode.EICB2CBirthDate),
          New TRefInfo(EInfoCode.EICB2CCity),
          New TRefInfo(EInfoCode.EICB2CZipCode),
          New TRefInfo(EInfoCode.EICB2CTitle),
          New TRefInfo(EInfoCode.EICB2CNationality),
          New TRefInfo(EInfoCode.EICB2CCountry),
          New TRefInfo(EInfoCode.EICUpid),
          New TRefInfo(EInfoCode.EICTicketNumberCashierCashDeskModel),
          New TRefInfo(EInfoCode.EICOrderNumber),
          New TRefInfo(EInfoCode.EICDiscountRate, ERefInfoType.ERITReal),
          New TRefInfo(EInfoCode.EICOperationDate, ERefInfoType.ERITDate),
          New TRefInfo(EInfoCode.EICAmountWithoutSymbol),
          New TRefInfo(EInfoCode.EICProductUnitPriceWithoutSymbol),
          New TRefInfo(EInfoCode.EICAdditionalControlBarCode, ERefInfoType.ERITBarCode)}

            ' Each row gets its label from message domain 58, numbered by the info code; the
            ' result of AddNew is not checked.
            Dim oRefInfo As New GRefInfo
            oRefInfo.Code = pi.Code
            oRefInfo.Type = pi.Type
            oRefInfo.Label = MMessage.FindMessage(58, pi.Code)
            oRefInfo.AddNew(True)
        Next
    End Sub

    Private Function AddNewGroupType(ByVal mode As CreateDataModeEnum,
                                     ByVal GroupTypeCode As EGroupTypeCode,
                                     ByVal Exclusive As Boolean) As Boolean
        ' The stored code comes from GetGroupTypeCode and the label from message domain 54,
        ' numbered by the enum value.
        Dim NewOne As New GGroupType
        NewOne.Code.Value = GGlobal.GDI.GetGroupTypeCode(GroupTypeCode).Value
        NewOne.Label.Value = MMessage.FindMessage(54, GroupTypeCode)
        NewOne.Exclusive.Value = Exclusive
        ' AddNew inserts the row; the other mode updates the row with this code, including its
        ' Exclusive flag.
        If mode = CreateDataModeEnum.AddNew Then
            AddNewGroupType = NewOne.AddNew(True)
        Else
            AddNewGroupType = NewOne.Update(True)
        End If
    End Function

    Private Function AddNewCashDeskType(ByVal mode As CreateDataModeEnum,
                                        ByVal ps_code As String,
                                        ByVal ps_label As String) As Boolean
        ' Builds a system cash desk type with no model code.
        Dim NewOne As New GCashDeskType
        NewOne.Code.Value = ps_code
        NewOne.Label.Value = ps_label
        NewOne.IsSystem.Value = True
        NewOne.CDTCodeModel.Value = ""
        ' A label-only update returns before the profile step, so no profile is added again.
        If mode = CreateDataModeEnum.UpdateLabelOnly Then
            Return NewOne.Update(True)
        End If
        ' A failed insert returns False before the profile is created.
        If Not NewOne.AddNew(True) Then Return False

        ' Creates the GSafe profile that ConnectCashier reads: company "CashDeskType", code and
        ' label equal to the type code.
        Dim profile As New GSafe.GProfile()
        profile.CompanyCode.Value = "CashDeskType"
        profile.Code.Value = NewOne.Code.Value
        profile.Label.Value = NewOne.Code.Value
        profile.InsertDate.Value = New GBasic.GBDate(Now).Value
        profile.UpdateDate.Value = New GBasic.GBDate(Now).Value
        Return profile.AddNew(True)
    End Function


    ''' <summary>
    ''' Checks that stock covers the paper given to cash desk models: for the given model only, or
    ''' for every model when All is True. Sequential paper needs each assigned number range covered
    ''' by stock ranges; other paper needs total stock quantity at least the total assigned
    ''' quantity.
    ''' </summary>
    Public Function TestCashDeskModelPaper(ByVal CompanyCode As GBString, ByVal Paper As GPaper, ByVal CashDeskModel As GCashDeskModel, ByVal All As Boolean) As Boolean


        Dim startCopy As Integer
        Dim Found As Boolean
        Dim CanContinue As Boolean
        Dim OK As Boolean
        Dim TempNum2 As Integer
        Dim NbFailed As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim rs2 As GMDBResultSet = Nothing
        Dim Nbr As Integer
        Dim sSQL As String

        CanContinue = True

        ' Sequential paper: each CashDeskModelPaper row is a range StartNum to EndNum that must
        ' exist in Stock.
        If Paper.SequentialPaper.Value Then
            sSQL = "SELECT StartNum,EndNum FROM CashDeskModelPaper "
            sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            sSQL &= " AND Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
            sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
            If Not All Then
                sSQL &= " AND CashDeskModel_Code" & CashDeskModel.Code.VBtoSQLEgal
            End If

            Found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)
            If Found Then
                ' The first assigned range that is not covered ends the check.
                While Not rs.EOF And CanContinue
                    ' TempNum2 holds the start of the range and NbFailed its end.
                    TempNum2 = rs.rdoColumns("StartNum").Value
                    NbFailed = rs.rdoColumns("endnum").Value
                    '-------------
                    sSQL = "SELECT EndNum FROM Stock "
                    sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                    sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                    ' First tries a single stock row that contains the whole range.
                    sSQL &= " AND StartNum <=" & TempNum2
                    sSQL &= " AND EndNum >=" & NbFailed
                    Found = MDB.ExecuteQueryWithResult(sSQL, rs2, Nbr)
                    If Not rs2 Is Nothing Then
                        rs2.Close()
                    End If
                    If Found Then
                        ' A single containing row is enough; the next range is checked.
                        If Nbr > 0 Then
                            CanContinue = True
                        Else
                            ' Otherwise the range is covered by chaining stock rows. Example:
                            ' range 100-300 with stock 50-150 and 151-320: the row with StartNum
                            ' <= 100 gives EndNum 150, so the search moves to StartNum = 151; that
                            ' row ends at 320, which is at least 300, so the range is covered.
                            OK = True
                            startCopy = TempNum2
                            sSQL = "SELECT EndNum FROM Stock "
                            sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                            sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                            sSQL &= " AND StartNum <=" & startCopy
                            While OK
                                Found = MDB.ExecuteQueryWithResult(sSQL, rs2, Nbr)
                                If Found Then
                                    If Nbr > 0 Then
                                        ' The next row must start right after this one's end;
                                        ' EndNum is read from the first row returned.
                                        startCopy = rs2.rdoColumns("EndNum").Value + 1
                                        If NbFailed <= rs2.rdoColumns("EndNum").Value Then
                                            CanContinue = True
                                            OK = False
                                        End If
                                    Else
                                        ' No row starts at the next number, so there is a gap: the
                                        ' check fails and the outer loop stops.
                                        CanContinue = False
                                        OK = False
                                    End If
                                    If Not rs2 Is Nothing Then
                                        rs2.Close()
                                    End If
                                Else
                                    CanContinue = False
                                    OK = False
                                End If
                                sSQL = "SELECT EndNum FROM Stock "
                                sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                                sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                                sSQL &= " AND StartNum =" & startCopy
                            End While
                        End If
                    Else
                        CanContinue = False
                    End If
                    ' The outer loop ends at the last range or at the first range that is not
                    ' covered.
                    rs.MoveNext()
                End While
                rs.Close()
            End If
        Else
            ' Non-sequential paper: compares total stock quantity with the total quantity assigned
            ' to cash desk models.
            sSQL = "SELECT SUM(Quantity) AS Qty "
            sSQL = sSQL & " FROM Stock "
            sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
            sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
            Found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)

            If Found Then
                If Not IsDBNull(rs.rdoColumns("Qty").Value) Then
                    TempNum2 = rs.rdoColumns("Qty").Value
                Else
                    ' No stock rows give a sum of null, which counts as 0.
                    TempNum2 = 0
                End If
                If Not rs Is Nothing Then
                    rs.Close()
                End If

                sSQL = "SELECT SUM(Quantity) AS Qty"
                sSQL = sSQL & " FROM CashDeskModelPaper"
                sSQL &= " WHERE CompanyCode" & CompanyCode.VBtoSQLEgal
                sSQL &= " AND Paper_CompanyCode" & Paper.CompanyCode.VBtoSQLEgal
                sSQL &= " AND Paper_Code" & Paper.Code.VBtoSQLEgal
                Found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)
                If Found Then
                    If Not IsDBNull(rs.rdoColumns("Qty").Value) Then
                        ' Example: stock 500 and assigned 450 pass; assigned 600 fails.
                        If TempNum2 >= rs.rdoColumns("Qty").Value Then
                            CanContinue = True
                        Else
                            CanContinue = False
                        End If
                    Else
                        ' Nothing assigned counts as covered.
                        CanContinue = True
                    End If
                    If Not rs Is Nothing Then
                        rs.Close()
                    End If
                Else
                    CanContinue = False
                End If

            Else
                CanContinue = False
            End If

        End If

        ' Needs both the last query to have run and no failed check; a sequential paper with no
        ' assigned ranges passes.
        TestCashDeskModelPaper = (Found And CanContinue)

    End Function

    Public Function ResetTmpCashDeskOpen() As Boolean
        ' Forwards to MCashDesk.ResetTmpCashDeskOpen and returns its answer.
        ResetTmpCashDeskOpen = MCashDesk.ResetTmpCashDeskOpen

    End Function

    ''' <summary>
    ''' Checks P against the resetting password stored in GESKI. Exactly one matching row is
    ''' required, and on failure error 0 is set on the shared error object.
    ''' </summary>
    Public Function ControlResettingPassword(ByVal P As GBString) As Boolean
        Dim bOk As Boolean
        Dim Nbr As Integer
        Dim rs As GMDBResultSet = Nothing
        Dim sSQL As String

        sSQL = "SELECT * FROM Geski "
        sSQL = sSQL & "WHERE ResettingPassword" & P.VBtoSQLEgal

        bOk = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)

        ' Zero or several matching rows both fail.
        bOk = (bOk And Nbr = 1)

        If bOk Then
            ' The value is compared again in VB after the database has matched it, so the
            ' database's text comparison alone does not decide.
            bOk = (P.Value = rs.rdoColumns("ResettingPassword").Value)
        End If
        If Not bOk Then
            GGlobal.GDI.Error.Init(MMessage, 0, 0, EErrorLevel.ELError, "GGData", "ControlResettingPassword", "", "", 0)
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If

        ControlResettingPassword = bOk

    End Function

    ''' <summary>
    ''' Changes the resetting password only after OldP passes ControlResettingPassword; any failure
    ''' sets error 1.
    ''' </summary>
    Public Function UpdateResettingPassword(ByVal OldP As GBString, ByVal P As GBString) As Boolean
        Dim sSQL As String

        If ControlResettingPassword(OldP) Then
            sSQL = "UPDATE Geski SET ResettingPassword=" & P.VBtoSQL
            ' Only rows holding the old password are updated.
            sSQL = sSQL & "WHERE ResettingPassword" & OldP.VBtoSQLEgal
            UpdateResettingPassword = MDB.ExecuteQuery(sSQL)
        Else
            UpdateResettingPassword = False
        End If

        If Not UpdateResettingPassword Then
            GGlobal.GDI.Error.Init(MMessage, 0, 1, EErrorLevel.ELError, "GGData", "UpdateResettingPassword", "", "", 0)
        End If

    End Function


    ''' <summary>
    ''' Maps a language to the English name that GBasic stores; a language with no case gives an
    ''' empty string.
    ''' </summary>
    Public Function GetLanguageString(ByVal Language As EListLanguage) As String

        Dim pLanguage As String = ""

        Select Case Language
            Case EListLanguage.de
                pLanguage = "German"
            Case EListLanguage.it
                pLanguage = "Italian"
            Case EListLanguage.es
                pLanguage = "Spanish"
            Case EListLanguage.en
                pLanguage = "English"
            Case EListLanguage.fr
                pLanguage = "French"
            Case EListLanguage.pt
                pLanguage = "Portuguese"
            Case EListLanguage.da
                pLanguage = "Danish"
        End Select

        GetLanguageString = pLanguage

    End Function

    ''' <summary>
    ''' Reverse of GetLanguageString; an unknown name returns the zero value of EListLanguage.
    ''' </summary>
    Public Function GetLanguageFromString(ByVal Language As String) As GDeclaration.EListLanguage

        Select Case Language
            Case "French"
                GetLanguageFromString = EListLanguage.fr
            Case "Italian"
                GetLanguageFromString = EListLanguage.it
            Case "Spanish"
                GetLanguageFromString = EListLanguage.es
            Case "English"
                GetLanguageFromString = EListLanguage.en
            Case "German"
                GetLanguageFromString = EListLanguage.de
            Case "Portuguese"
                GetLanguageFromString = EListLanguage.pt
            Case "Danish"
                GetLanguageFromString = EListLanguage.da
        End Select

    End Function


    ''' <summary>
    ''' Keeps the current UI culture when it already uses the requested language, otherwise uses a
    ''' fixed culture for it. Example: current fr-CA with fr keeps fr-CA; current en-US with fr
    ''' gives fr-FR.
    ''' </summary>
    Public Function GetCultureInfoFromLanguage(ByVal Language As GDeclaration.EListLanguage) As System.Globalization.CultureInfo

        Dim cultureInfo As System.Globalization.CultureInfo = System.Globalization.CultureInfo.CurrentUICulture

        Select Case Language
            Case EListLanguage.de
                If (Not cultureInfo.IetfLanguageTag.StartsWith("de")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("de-DE")
                End If
            Case EListLanguage.es
                If (Not cultureInfo.IetfLanguageTag.StartsWith("es")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("es-ES")
                End If
            Case EListLanguage.fr
                If (Not cultureInfo.IetfLanguageTag.StartsWith("fr")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("fr-FR")
                End If
            Case EListLanguage.pt
                If (Not cultureInfo.IetfLanguageTag.StartsWith("pt")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("pt-PT")
                End If
            Case EListLanguage.da
                If (Not cultureInfo.IetfLanguageTag.StartsWith("da")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("da-DK")
                End If
            ' Languages with no case of their own, en and it among them, come here and give en-GB
            ' unless the current culture is already English.
            Case Else
                If (Not cultureInfo.IetfLanguageTag.StartsWith("en")) Then
                    cultureInfo = System.Globalization.CultureInfo.GetCultureInfoByIetfLanguageTag("en-GB")
                End If
        End Select

        GetCultureInfoFromLanguage = cultureInfo

    End Function


    ''' <summary>
    ''' Maps a culture to a language by the start of its IETF tag; tags that match none of these
    ''' keep DefaultLanguage.
    ''' </summary>
    Public Function GetLanguageFromCultureInfo(ByVal cultureInfo As System.Globalization.CultureInfo) As GDeclaration.EListLanguage
        GetLanguageFromCultureInfo = DefaultLanguage
        If cultureInfo.IetfLanguageTag.StartsWith("de") Then
            GetLanguageFromCultureInfo = EListLanguage.de
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("es") Then
            GetLanguageFromCultureInfo = EListLanguage.es
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("fr") Then
            GetLanguageFromCultureInfo = EListLanguage.fr
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("pt") Then
            GetLanguageFromCultureInfo = EListLanguage.pt
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("da") Then
            GetLanguageFromCultureInfo = EListLanguage.da
        ElseIf cultureInfo.IetfLanguageTag.StartsWith("en") Then
            GetLanguageFromCultureInfo = EListLanguage.en
        End If
    End Function

    ''' <summary>
    ''' Language named in the GBasic settings, converted by GetLanguageFromString.
    ''' </summary>
    Public ReadOnly Property DefaultLanguage As GDeclaration.EListLanguage
        Get
            Return GetLanguageFromString(GBasicGBGlobal_definst.GB.Language)
        End Get
    End Property

    ''' <summary>
    ''' Tells whether an info list has no items, caching the answer per list code until
    ''' ResetInfoListItemIsEmpty clears the cache. The cache key is the code alone, with no company.
    ''' </summary>
    Public Function InfoListItemIsEmpty(ByVal Code As GBString) As Boolean
        If isListItemEmpty Is Nothing Then
            isListItemEmpty = New Dictionary(Of String, Boolean)()
        End If
        If Not isListItemEmpty.ContainsKey(Code.Value) Then
            Dim Nbr As Integer
            Dim rs As GMDBResultSet = Nothing
            Dim sSQL As String
            Dim found As Boolean
            sSQL = "SELECT COUNT(*) AS NBR FROM InfoListItem"
            sSQL &= " WHERE InfoList_Code" & Code.VBtoSQLEgal
            ' A COUNT query returns one row; a count of 0 makes found True, meaning empty.
            found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)
            ' If the query fails, found stays False and the list is cached as not empty.
            If found AndAlso Nbr > 0 Then
                If rs.rdoColumns("NBR").Value = 0 Then
                    found = True
                Else
                    found = False
                End If
            End If

            If Not rs Is Nothing Then
                rs.Close()
            End If
            isListItemEmpty(Code.Value) = found
        End If
        ' Later calls for the same code read the cache and run no query.
        InfoListItemIsEmpty = isListItemEmpty(Code.Value)
    End Function

    Public Sub ResetInfoListItemIsEmpty()
        ' Dropping the dictionary makes the next InfoListItemIsEmpty call create a new one and
        ' query again.
        isListItemEmpty = Nothing
    End Sub

    ''' <summary>
    ''' Builds, but does not run, the SQL listing the price groups a contract customer may use.
    ''' Result columns are CCode and CodeLabel. Which price groups are listed depends on the
    ''' customer's contract type. A customer that is not found gives an empty string.
    ''' </summary>
    Public Function MakeReqPriceGroupOfContractCustomer(ByVal CompanyCode As GBString, ByVal ContractCustomerCode As GBString) As String
        Dim sSQL As String = ""
        Dim rs As GMDBResultSet = Nothing
        Dim found As Boolean
        Dim Nbr As Integer
        Dim C As GAbstractGContract = Nothing
        Dim CCCode As New GBString
        Dim gdcComponent As GAbstractGDCComponent = Nothing
        Dim cond As String = ""
        Dim Contactcustomer As GContractCustomer = New GContractCustomer()
        Dim bString As GBString = New GBString()
        Dim bString2 As GBString = New GBString()
        Dim ContractCode As GBString = New GBString()
        ' Reads the contract type and contract code of the customer.
        sSQL = "SELECT contracttype,Contract_Code FROM contractcustomer "
        sSQL &= " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
        sSQL &= " AND  Code" & ContractCustomerCode.VBtoSQLEgal
        found = MDB.ExecuteQueryWithResult(sSQL, rs, Nbr)
        sSQL = ""
        ' Any count other than exactly one row leaves sSQL empty.
        If found And Nbr = 1 Then
            CCCode.Value = ContractCustomerCode.Value
            If Not IsDBNull(rs.rdoColumns("Contract_Code").Value) Then
                ContractCode.Value = rs.rdoColumns("Contract_Code").Value
            End If

            ' Chooses the price group query by contract type.
            Select Case rs.rdoColumns("contracttype").Value
                Case EContractCUType.ECCUTNone
                    ' No contract: every price group of the company whose type is
                    ' company-and-supplier or supplier.
                    sSQL = " SELECT ltrim(rtrim(Code)) AS CCode,Code+' '+Label AS CodeLabel"
                    sSQL = sSQL & " FROM PriceGroup "
                    sSQL &= " WHERE CompanyCode " & CompanyCode.VBtoSQLEgal
                    sSQL &= " AND ( type= " & GDeclaration.EPriceGroupType.EPGTCompanyAndSupplier
                    sSQL &= " OR type= " & GDeclaration.EPriceGroupType.EPGTSupplier
                    sSQL &= ") ORDER BY Code,Label "
                Case EContractCUType.ECCUTContract
                    ' Standard contract: the price groups linked to the contract in
                    ' ContractPriceGroup.
                    sSQL = " SELECT ltrim(rtrim(PriceGroup.Code)) AS CCode,ltrim(rtrim(PriceGroup.Code))+' '+PriceGroup.Label AS CodeLabel"
                    sSQL = sSQL & " FROM ContractPriceGroup,PriceGroup"
                    sSQL &= " WHERE ContractPriceGroup.CompanyCode " & CompanyCode.VBtoSQLEgal
                    sSQL &= " AND ContractPriceGroup.Contract_Code " & ContractCode.VBtoSQLEgal
                    sSQL = sSQL & " AND PriceGroup.CompanyCode = ContractPriceGroup.PriceGroup_CompanyCode"
                    sSQL = sSQL & " AND PriceGroup.Code = ContractPriceGroup.PriceGroup_Code"
                    sSQL = sSQL & " ORDER BY PriceGroup.Code"
                Case EContractCUType.ECCUTBlockContract, EContractCUType.ECCUTCommContract, EContractCUType.ECCUTBedDayContract, EContractCUType.ECCUTReservationContract, EContractCUType.ECCUTRideContract

                    ' Block, commission and ride contracts read their ContractPriceGroup links
                    ' through their component's connection. Bed-day and reservation contracts carry
                    ' a single price group on the contract itself. A contract whose component is
                    ' not loaded, or that is not found, adds no condition.
                    Select Case rs.rdoColumns("contracttype").Value
                        ' Gives the component that holds contracts of this type; it may be
                        ' Nothing.
                        Case EContractCUType.ECCUTBlockContract
                            gdcComponent = GDI.GDCB
                        Case EContractCUType.ECCUTCommContract
                            gdcComponent = GDI.GDCComm
                        Case EContractCUType.ECCUTBedDayContract
                            gdcComponent = GDI.GDCBedDay
                        Case EContractCUType.ECCUTReservationContract
                            gdcComponent = GDI.GDCReservation
                        Case EContractCUType.ECCUTRideContract
                            gdcComponent = GDI.GDCRide
                    End Select
                    ' Without the component, found becomes False and the contract is not read.
                    found = gdcComponent IsNot Nothing AndAlso gdcComponent.FindContract(CompanyCode, ContractCode, C)
                    If found And rs.rdoColumns("contracttype").Value <> EContractCUType.ECCUTBedDayContract And rs.rdoColumns("contracttype").Value <> EContractCUType.ECCUTReservationContract Then

                        ' The links are read through the component's own connection, not through
                        ' MDB.
                        sSQL = "SELECT PriceGroup_CompanyCode,PriceGroup_Code FROM ContractPriceGroup"
                        sSQL &= " WHERE CompanyCode " & C.CompanyCode.VBtoSQLEgal
                        sSQL &= " AND Contract_Code " & C.Code.VBtoSQLEgal
                        sSQL = sSQL & " ORDER BY PriceGroup_CompanyCode"

                        Dim rs2 As GMDBResultSet = Nothing
                        found = gdcComponent.ExecuteQueryWithResult(sSQL, rs2, Nbr)

                        If found And Nbr <> 0 Then

                            Dim collectionGCAC As New GCollectionGCodeAndCompany
                            ' Collects each linked price group as a code and company pair.
                            Do While Not rs2.EOF
                                Dim codeAndCompany As New GCodeAndCompany
                                bString.SQLToVB(rs2.rdoColumns("PriceGroup_Code"))
                                codeAndCompany.Code = bString.Value
                                bString2.SQLToVB(rs2.rdoColumns("PriceGroup_CompanyCode"))
                                codeAndCompany.CompanyCode = bString2.Value
                                rs2.MoveNext()
                                collectionGCAC.Add(codeAndCompany)
                            Loop
                            ' Turns the pairs into the condition on Code and CompanyCode that is
                            ' added to the final query.
                            cond = collectionGCAC.MakeSQLLimitEgal("Code", "CompanyCode", False)
                            rs2.Close()

                        End If
                    ElseIf found Then
                        ' Late-bound access, because PriceGroup_Code and PriceGroup_CompanyCode
                        ' belong to the bed-day and reservation contract types, not to
                        ' GAbstractGContract.
                        cond = " AND Code = " & CObj(C).PriceGroup_Code.VBtoSQL
                        cond &= " AND CompanyCode =" & CObj(C).PriceGroup_CompanyCode.VBtoSQL
                    End If

                    ' This query has no company filter of its own: it is limited only by cond, so
                    ' with an empty cond it lists every such price group.
                    sSQL = " SELECT ltrim(rtrim(Code)) AS CCode,Code+' '+ Label AS CodeLabel"
                    sSQL = sSQL & " FROM PriceGroup"
                    sSQL &= " WHERE  ( type= " & GDeclaration.EPriceGroupType.EPGTCompanyAndSupplier
                    sSQL &= " OR type= " & GDeclaration.EPriceGroupType.EPGTSupplier
                    sSQL = sSQL & ") " & cond
                    sSQL = sSQL & " ORDER BY Code,Label "

            End Select
        End If

        If Not rs Is Nothing Then
            rs.Close()
        End If
        ' Returns the SQL text; the caller runs it.
        MakeReqPriceGroupOfContractCustomer = sSQL

    End Function
    Public Function RAZTax(ByVal CompanyCode As GBString) As Boolean
        ' Forwards to MTicket.RazTax for the company.
        Return MTicket.RazTax(CompanyCode)

    End Function

    ''' <summary>
    ''' Starts the tax period cursor of one tax, returning each period's start date and rate.
    ''' </summary>
    Public Function FindFirstTaxPeriod(ByVal TaxCompanyCode As GBString, ByVal TaxCode As GBString, ByRef StartDate As GBDate, ByRef TaxRate As GBDouble) As Boolean
        FindFirstTaxPeriod = MPayment.FindFirstTaxPeriod(TaxCompanyCode, TaxCode, StartDate, TaxRate)
    End Function

    ''' <summary>
    ''' Continues the tax period cursor.
    ''' </summary>
    Public Function FindNextTaxPeriod(ByRef StartDate As GBDate, ByRef TaxRate As GBDouble) As Boolean
        FindNextTaxPeriod = MPayment.FindNextTaxPeriod(StartDate, TaxRate)
    End Function

    ''' <summary>
    ''' Builds a code-and-company item list from query on MDB, passing the fixed extra arguments
    ''' True and 5.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String) As GBasic.GItemList
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, IsSortedByCodeAndCompanyCode, bDisplayCompanyCode, query, CodeField, CompanyCodeField, LabelField, True, 5)
    End Function

    ''' <summary>
    ''' Uses a code length of 5.
    ''' </summary>
    Public Shared Function MakeDefaultItemList(ByVal TableName As String, ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeDefaultItemList(TableName, Company, WithSuppliers, 5)
    End Function
    Public Shared Function MakeDefaultItemList(ByVal TableName As String, ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal CodeLength As Integer) As GBasic.GItemList
        ' Filters by the company's configuration codes, with or without suppliers; this form
        ' passes True where the WithoutCode form passes False.
        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(MDB, Company.IsOtherConfigSuppliers, TableName, "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers), True, CodeLength)
    End Function

    ''' <summary>
    ''' Uses a code length of 5.
    ''' </summary>
    Public Shared Function MakeDefaultItemListWithoutCode(ByVal TableName As String, ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeDefaultItemListWithoutCode(TableName, Company, WithSuppliers, 5)
    End Function

    ''' <summary>
    ''' Same filter as MakeDefaultItemList, passing False in place of True.
    ''' </summary>
    Public Shared Function MakeDefaultItemListWithoutCode(ByVal TableName As String, ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal CodeLength As Integer) As GBasic.GItemList
        Return GBasic.GItemList.MakeDefaultListCodeAndCompany(MDB, Company.IsOtherConfigSuppliers, TableName, "WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers), False, CodeLength)
    End Function

    Public Function FindAllActionPads(ByVal CompanyCode As String, ByRef ActionPads As List(Of GActionPad)) As Boolean
        ' Wraps the plain string company code in a GBString for MActionPad.
        Return MActionPad.FindAll(New GBString(CompanyCode), ActionPads)
    End Function

    Public Function FindAllMoreInfo(ByVal CompanyCode As GBString, ByRef MoreInfos As List(Of GMoreInfo)) As Boolean
        ' Loads every additional-information definition of the company.
        Return MMoreInfo.FindAllMoreInfo(CompanyCode, MoreInfos)
    End Function

    Public Function FindAllInfoListItem(ByVal CompanyCode As GBString, ByRef InfoListItems As List(Of GInfoListItem)) As Boolean
        ' Loads every info list item of the company.
        Return MMoreInfo.FindAllInfoListItem(CompanyCode, InfoListItems)
    End Function

    Public Function RebuildAllTicketLabelFromCategories(ByVal Tickets As GCollectionGTicket, ByVal GCommit As Boolean) As Boolean
        ' Lets MTicket rebuild the labels of the given tickets; GCommit is passed on unchanged.
        Return MTicket.RebuildAllTicketsLabels(Tickets, GCommit)
    End Function

    ''' <summary>
    ''' Builds the photo file name for the first ticket of a request. A missing ticket list,
    ''' permission id or ticket sets an error and returns "".
    ''' </summary>
    Public Function PhotoFileName(ByVal Request As GRequest, ByVal endValidityDate As Date) As String

        If Request.RTicketsCodes Is Nothing OrElse Request.RTicketsCodes.Count = 0 Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("RTicketsCodes is null or empty", EErrorLevel.ELError, Me.GetType().Name, MethodBase.GetCurrentMethod.Name, Request.BuildFileName)
            Return ""
        End If

        ' The first entry of RTicketsCodes, at index 1, decides the name.
        Dim permanentRTC As GRTicketCode = Request.RTicketsCodes.Item(1)

        If String.IsNullOrEmpty(permanentRTC.PermissionUPID) Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("PermissionUPID is null or empty", EErrorLevel.ELError, Me.GetType().Name, MethodBase.GetCurrentMethod.Name, Request.BuildFileName)
            Return ""
        End If

        Dim ticketCodeUsage As New GTicketCodeUsage(Request.CompanyCode.Value, permanentRTC.TicketCode)
        ' The ticket is read through GDataProxy's cache with the request's company and the ticket
        ' code.
        Dim ticket As GTicket = GDataProxy.GetTicket(ticketCodeUsage)

        If ticket Is Nothing Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("Ticket not found", EErrorLevel.ELError, Me.GetType().Name, MethodBase.GetCurrentMethod.Name, Request.BuildFileName & " TicketCode=" & permanentRTC.TicketCode)
            Return ""
        End If

        Return PhotoFileName(permanentRTC.PermissionUPID, Request.SerialNumber.Value, ticket, ticketCodeUsage.Usage, endValidityDate, permanentRTC.DomainNumber)

    End Function

    ''' <summary>
    ''' Joins the parts with "_": domain, unit code with two-digit usage, the three parts of the
    ''' permission id, serial number, end date as yyyyMMdd and ".jpg". Example: domain 2, unit DAY,
    ''' usage 3, permission A_B_C, serial S1 give "2_DAY03_A_B_S1_C_&lt;yyyyMMdd&gt;.jpg".
    ''' </summary>
    Public Function PhotoFileName(ByVal permissionUPID As String, ByVal serialNumber As String, ByVal ticket As GTicket, ByVal usage As Int16, ByVal endValidityDate As Date, ByVal domainNumber As Integer) As String

        Dim permissionSplit As String() = permissionUPID.Split({"_"c})
        ' The permission id must have exactly three parts separated by "_".
        If permissionSplit.Length <> 3 Then
            GBasicGBGlobal_definst.GB.Error.InitWithString("Invalid PermissionUPID", EErrorLevel.ELError, Me.GetType().Name, MethodBase.GetCurrentMethod.Name, permissionUPID)
            Return ""
        End If
        Dim uuid As String = permissionSplit(0)
        Dim cashDeskCode As String = permissionSplit(1)
        Dim controlNumber As String = permissionSplit(2)
        Dim ticketUnitUsage As String
        If ticket IsNot Nothing Then
            ticketUnitUsage = ticket.Unit_Code.Value & usage.ToString("00")
        Else
            ' Without a ticket, "#00" takes the place of the unit and usage.
            ticketUnitUsage = "#00"
        End If
        PhotoFileName = domainNumber.ToString & "_" & ticketUnitUsage & "_" & uuid & "_" & cashDeskCode & "_" & serialNumber & "_" & controlNumber & "_" & endValidityDate.ToString("yyyyMMdd") & ".jpg"
    End Function

    ''' <summary>
    ''' Set by Init from the default company's "SDTAControl" permission; False when that company is
    ''' not found.
    ''' </summary>
    Private _IsLongProductCode As Boolean
    Public ReadOnly Property IsLongProductCode As Boolean
        Get
            Return _IsLongProductCode
        End Get
    End Property

    ''' <summary>
    ''' Clears the client fields; card, card group and loyalty fields are left as they are.
    ''' </summary>
    Public Sub ResetAllClientValues()
        ClientNameToEdit.Value = ""
        ClientSurnameToEdit.Value = ""
        ClientGuaranteeTypeToEdit.Value = ""
        ClientGuaranteeToEdit.Value = ""
        ClientTypeListToEdit.Value = ""
        ClientAddress1ToEdit.Value = ""
        ClientAddress2ToEdit.Value = ""
        ClientAddress3ToEdit.Value = ""
        ClientAddress4ToEdit.Value = ""
        ClientCityToEdit.Value = ""
        ClientZipCodeToEdit.Value = ""
        ' The birth date is set to null rather than to a date.
        ClientBirthDateToEdit.SetDateTimeNull()
        ClientTitleToEdit.Value = ""
        ClientNationalityToEdit.Value = ""
        ClientCountryToEdit.Value = ""

    End Sub

    ''' <summary>
    ''' Copies client fields from keyed values; a key that is absent leaves its field unchanged.
    ''' </summary>
    Public Sub SetAllClientValues(ClientValues As GGenericCollection(Of String))
        If ClientValues.ExistItem("ClientNameToEdit") Then
            ClientNameToEdit.Value = ClientValues.FindItem("ClientNameToEdit")
        End If
        If ClientValues.ExistItem("ClientSurnameToEdit") Then
            ClientSurnameToEdit.Value = ClientValues.FindItem("ClientSurnameToEdit")
        End If
        If ClientValues.ExistItem("ClientGuaranteeTypeToEdit") Then
            ClientGuaranteeTypeToEdit.Value = ClientValues.FindItem("ClientGuaranteeTypeToEdit")
        End If
        If ClientValues.ExistItem("ClientGuaranteeToEdit") Then
            ClientGuaranteeToEdit.Value = ClientValues.FindItem("ClientGuaranteeToEdit")
        End If
        If ClientValues.ExistItem("ClientTypeListToEdit") Then
            ClientTypeListToEdit.Value = ClientValues.FindItem("ClientTypeListToEdit")
        End If
        ' The address, city, zip, title, nationality, country and birth date keys drop the ToEdit
        ' suffix that the first five keys keep.
        If ClientValues.ExistItem("ClientAddress1") Then
            ClientAddress1ToEdit.Value = ClientValues.FindItem("ClientAddress1")
        End If
        If ClientValues.ExistItem("ClientAddress2") Then
            ClientAddress2ToEdit.Value = ClientValues.FindItem("ClientAddress2")
        End If
        If ClientValues.ExistItem("ClientAddress3") Then
            ClientAddress3ToEdit.Value = ClientValues.FindItem("ClientAddress3")
        End If
        If ClientValues.ExistItem("ClientAddress4") Then
            ClientAddress4ToEdit.Value = ClientValues.FindItem("ClientAddress4")
        End If
        If ClientValues.ExistItem("ClientCity") Then
            ClientCityToEdit.Value = ClientValues.FindItem("ClientCity")
        End If
        If ClientValues.ExistItem("ClientZipCode") Then
            ClientZipCodeToEdit.Value = ClientValues.FindItem("ClientZipCode")
        End If
        If ClientValues.ExistItem("ClientBirthDate") Then
            ' The birth date is parsed as an ISO 8601 string.
            ClientBirthDateToEdit.ConvertFromISO8601DateTime(ClientValues.FindItem("ClientBirthDate"))
        End If
        If ClientValues.ExistItem("ClientTitle") Then
            ClientTitleToEdit.Value = ClientValues.FindItem("ClientTitle")
        End If
        If ClientValues.ExistItem("ClientNationality") Then
            ClientNationalityToEdit.Value = ClientValues.FindItem("ClientNationality")
        End If
        If ClientValues.ExistItem("ClientCountry") Then
            ClientCountryToEdit.Value = ClientValues.FindItem("ClientCountry")
        End If
    End Sub


    ''' <summary>
    ''' Same as GetLabel with no parameters, which ends in GBasic.GGBasic.GetLabel.
    ''' </summary>
    Public Function GetLabel(ByVal o As Object) As String

        Return GetLabel(o, Nothing)

    End Function

    ''' <summary>
    ''' Gives a display label that depends on the object's type and on optional parameters; any case
    ''' not handled below uses GBasic.GGBasic.GetLabel.
    ''' </summary>
    Public Function GetLabel(ByVal o As Object, ByVal params() As Object) As String
        If TypeOf (o) Is GUnit Then
            Dim unit As GUnit = CType(o, GUnit)
            If params IsNot Nothing AndAlso params.Length > 0 Then
                Dim contractcustomer As GContractCustomer = Nothing
                Dim pricegroup As GPriceGroup = Nothing
                Dim ticket As GTicket = Nothing
                Dim usage As Short? = Nothing
                ' Parameters are matched by type, so their order does not matter; a Short is taken
                ' as the usage.
                For Each p As Object In params
                    If TypeOf (p) Is GContractCustomer Then
                        contractcustomer = CType(p, GContractCustomer)
                    Else
                        If TypeOf (p) Is GPriceGroup Then
                            pricegroup = CType(p, GPriceGroup)
                        Else
                            If TypeOf (p) Is GTicket Then
                                ticket = CType(p, GTicket)
                            Else
                                If TypeOf (p) Is Short Then
                                    usage = CType(p, Short?)
                                End If
                            End If
                        End If
                    End If
                Next
                If usage.HasValue Then
                    Dim validity As New GValidity
                    ' A validity for this unit and usage gives its label.
                    If GDI.FindValidity(unit.CompanyCode, unit.Code, usage.Value, validity) Then
                        Return validity.Label.Value
                    Else
                        ' Without a validity, a manual-unit ticket with a single unit count gets
                        ' "? " before the unit label.
                        If ticket IsNot Nothing AndAlso ticket.PriceMode = ETicketPriceMode.ETPMManualUnit AndAlso ticket.MinUnit = ticket.MaxUnit Then
                            Return "? " & GetLabel(o)
                        Else
                            ' Otherwise the usage is added after the label, for example "Day (03)"
                            ' for usage 3.
                            Return GetLabel(o) & " (" & usage.Value.ToString("00") & ")"
                        End If
                    End If
                End If
            End If
        ElseIf TypeOf (o) Is GTicket Then
            Dim ticket As GTicket = CType(o, GTicket)
            ' A ticket with a range of units and one Short parameter shows that count, for example
            ' "Adult (05)".
            If ticket.MinUnit <> ticket.MaxUnit AndAlso params IsNot Nothing AndAlso params.Length = 1 AndAlso TypeOf (params(0)) Is Short Then
                Return GetLabel(o) & " (" & CShort(params(0)).ToString("00") & ")"
            End If
        ElseIf TypeOf (o) Is GPaymentType Then
            Dim pt As GPaymentType = CType(o, GPaymentType)
            ' Payment types that select a currency add the currency label after " - ".
            If pt.SelectCurrency.Value AndAlso params IsNot Nothing AndAlso params.Length = 1 AndAlso TypeOf (params(0)) Is GCurrency Then
                Return GetLabel(o) & " - " & GetLabel(params(0))
            End If
        ElseIf TypeOf (o) Is GContractCustomer Then
            Dim cc As GContractCustomer = CType(o, GContractCustomer)
            Dim comp As GCompany = GDataProxy.GetCompany(GGlobal.GDI.CompanyCode)
            ' New cash desks use the data presentation of B2B customers; without one, or with
            ' another representation, the generic label is used.
            If GBasic.GGBasic.IsNewCashDesk Then
                Dim dp As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, EDataType.EDTB2BCustomer)
                If dp IsNot Nothing Then
                    Select Case dp.Representation
                        Case ERepresentation.ERName
                            Return cc.Name.Value
                        Case ERepresentation.ERCodeName
                            Return cc.Code.Value & " " & cc.Name.Value
                        Case ERepresentation.ERNameCode
                            Return cc.Name.Value & " (" & cc.Code.Value & ")"
                    End Select
                End If
            Else
                ' Other cash desks order code then name when the default company sorts contract
                ' customers by code, and name then code otherwise.
                If comp IsNot Nothing AndAlso comp.B2BOrderBy = EOrderContractCustomer.EOCCCode Then
                    Return cc.Code.Value & " " & cc.Name.Value
                Else
                    Return cc.Name.Value & " (" & cc.Code.Value & ")"
                End If
            End If
        ElseIf TypeOf (o) Is GGroup Then
            Dim group As GGroup = CType(o, GGroup)
            Dim groupType As New GGroupType
            ' A group is shown as "group type label - group label", with the type code if the type
            ' is not found.
            If FindGroupType(group.GroupType_Code, groupType) Then
                Return groupType.Label.Value & " - " & GBasic.GGBasic.GetLabel(group)
            Else
                Return group.GroupType_Code.Value & " - " & GBasic.GGBasic.GetLabel(group)
            End If
        End If
        Return GBasic.GGBasic.GetLabel(o)
    End Function

    ''' <summary>
    ''' Returns the sort order of a unit's validity for the usage given among the parameters; every
    ''' other case returns 0.
    ''' </summary>
    Public Function GetSortOrder(ByVal o As Object, ByVal params() As Object) As Long
        If TypeOf (o) Is GUnit Then
            Dim unit As GUnit = CType(o, GUnit)
            If params IsNot Nothing AndAlso params.Length > 0 Then
                Dim contractcustomer As GContractCustomer = Nothing
                Dim pricegroup As GPriceGroup = Nothing
                Dim ticket As GTicket = Nothing
                Dim usage As Short? = Nothing
                For Each p As Object In params
                    If TypeOf (p) Is GContractCustomer Then
                        contractcustomer = CType(p, GContractCustomer)
                    Else
                        If TypeOf (p) Is GPriceGroup Then
                            pricegroup = CType(p, GPriceGroup)
                        Else
                            If TypeOf (p) Is GTicket Then
                                ticket = CType(p, GTicket)
                            Else
                                If TypeOf (p) Is Short Then
                                    usage = CType(p, Short?)
                                End If
                            End If
                        End If
                    End If
                Next
                If usage.HasValue Then
                    Dim validity As New GValidity
                    If GDI.FindValidity(unit.CompanyCode, unit.Code, usage.Value, validity) Then
                        Return validity.SortOrder
                    Else
                        Return 0
                    End If
                End If
            End If
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Imports action pads from the model for each company, walking the company cursor.
    ''' </summary>
    Public Function ImportActionPadsFromModelForAllCompanies() As Boolean
        Dim result As Boolean = True

        Dim c As New GCompany
        Dim found As Boolean = GDI.FindFirstCompany(c)
        While found
            ' And, not AndAlso, so every company is processed even after a failure; the result is
            ' False if any import failed.
            result = result And
            MActionPad.ImportFromModelForCompany(c.Code)

            found = GDI.FindNextCompany(c)
        End While

        Return result

    End Function

    ''' <summary>
    ''' Imports action pads from folderPath for each company.
    ''' </summary>
    Public Function ImportActionPadsFromFolderForAllCompanies(folderPath As String) As Boolean

        Dim result As Boolean = True

        Dim c As New GCompany
        Dim found As Boolean = GDI.FindFirstCompany(c)
        While found
            ' As above, every company is processed and any failure makes the result False.
            result = result And
                MActionPad.ImportFromFolderForCompany(folderPath, c.Code)

            found = GDI.FindNextCompany(c)
        End While

        Return result

    End Function

    ''' <summary>
    ''' Builds a one-company setup from scratch: English language, system data, company "99", the
    ''' "SDTAControl" permission, a dummy cash desk model, the central desk set up as an automat, a
    ''' reloading support and a new configuration end date. It returns False at the first failed
    ''' step, and rows created before that step remain.
    ''' </summary>
    Public Function InitQualarixDTA() As Boolean
        GBasicGBGlobal_definst.GB.Language = GetLanguageString(EListLanguage.en)
        GBasicGBGlobal_definst.GB.SaveLanguageInConfig()

        ' The company count is reset before InitCompanies and set to 1 once the company exists,
        ' which also becomes the default company.
        GGlobal.GDI.NumberOfCompany = 0
        GCodeGenerator.Reset()
        GDataProxy.Reset()
        GGlobal.GDI.InitCompanies()

        Dim comp As New GCompany
        comp.Code.Value = "99"
        comp.Name.Value = "QUALARIX"
        If Not comp.AddNew(True) Then Return False
        If Not comp.Init(True) Then Return False
        GGlobal.GDI.NumberOfCompany = 1
        GGlobal.GDI.CompanyCode.Value = comp.Code.Value

        Dim MyCashier As New GCashier
        ' Fails unless a cashier with code AA exists for the new company at this point.
        If Not GGlobal.GDI.FindCashier(comp.Code, New GBString("AA"), MyCashier) Then Return False

        Dim s As New GSafe.GService
        If Not GSafeGSGlobal_definst.GSA.FindService(New GBString("SDTAControl"), s) Then Return False

        ' The permission is linked both to the company and to cashier AA's profile.
        Dim found As Boolean = comp.LinkAutorisation(s, True)
        If Not found Then Return False

        found = MyCashier.Profile.LinkAutorisation(s, True)
        If Not found Then Return False

        'create cash desk model
        Dim mycashdesk_model As New GCashDeskModel
        mycashdesk_model.Code.Value = "99999"
        mycashdesk_model.CompanyCode.Value = comp.Code.Value
        mycashdesk_model.Label.Value = "Dummy Cash Desk"
        If Not mycashdesk_model.AddNew(True) Then Return False

        Dim mypaymenttype As New GPaymentType
        If Not GGlobal.GDI.FindPaymentType(comp.Code, New GBString("CC"), mypaymenttype) Then Return False

        Dim mycashdesk As New GCashDesk
        ' The central cash desk is set up as an automat with the new model, cashier AA and payment
        ' type CC.
        If Not GGlobal.GDI.FindCentral(comp.Code, mycashdesk) Then Return False
        With mycashdesk
            .AutomatCaskDeskModelCode.Value = mycashdesk_model.Code.Value
            .AutomatUserCode.Value = MyCashier.Code.Value
            .APaymentType_CompanyCode.Value = mypaymenttype.CompanyCode.Value
            .AutomatPaymentType.Value = mypaymenttype.Code.Value
            .AutomatType.Value = 1
            .AReloadEnabled.Value = True
            .AExtensionEnabled.Value = False
            .APayLaterEnabled.Value = False
            .AutomatForceDeposit.Value = False
            .AutomatDisplayMode = EAutomatDisplayMode.ThreeScreen
            .AutomatChangeValidityHour.Value = #11:59:59 PM#
            If Not .Update(True) Then Return False
        End With
        ' The support type is created before the support that refers to its code and company.
        Dim mySupportType As New GSupportType()
        With mySupportType
            .Code = "RLOAD"
            .CompanyCode = comp.Code.Value
            .Label = "Qualarix Reloading"
            .Kind = MediaKind.SwatchGlove
            If Not .AddNew(Nothing, True) Then Return False
        End With
        Dim mySupport As New GSupport
        With mySupport
            .Code.Value = "RLOAD"
            .CompanyCode.Value = comp.Code.Value
            .Label.Value = "Qualarix Reloading"
            .SupportType_Code.Value = mySupportType.Code
            .SupportType_CompanyCode.Value = mySupportType.CompanyCode
            If Not .AddNew(True) Then Return False
        End With
        ' The configuration end date is set and saved.
        GDConfig.EndDate.Value = #12/31/2025#
        If Not GDConfig.Update(True) Then Return False
        Return True
    End Function

    ''' <summary>
    ''' Saves the order of the given product types through MTicket; GCommit is passed on unchanged.
    ''' </summary>
    Public Function UpdateProductTypeSortOrder(ByVal ProductTypes As List(Of GProductType), ByVal GCommit As Boolean) As Boolean
        UpdateProductTypeSortOrder = GGlobal.MTicket.UpdateProductTypeSortOrder(ProductTypes, GCommit)
    End Function

    ''' <summary>
    ''' Resets the product type sort order.
    ''' </summary>
    Public Function ResetProductTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetProductTypeSortOrder = GGlobal.MTicket.ResetProductTypeSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given customer types.
    ''' </summary>
    Public Function UpdateCustomerTypeSortOrder(ByVal CustomerTypes As List(Of GCustomerType), ByVal GCommit As Boolean) As Boolean
        UpdateCustomerTypeSortOrder = MTicket.UpdateCustomerTypeSortOrder(CustomerTypes, GCommit)
    End Function

    ''' <summary>
    ''' Resets the customer type sort order.
    ''' </summary>
    Public Function ResetCustomerTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetCustomerTypeSortOrder = MTicket.ResetCustomerTypeSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given validities.
    ''' </summary>
    Public Function UpdateValiditySortOrder(ByVal Validities As List(Of GValidity), ByVal GCommit As Boolean) As Boolean
        UpdateValiditySortOrder = MTicket.UpdateValiditySortOrder(Validities, GCommit)
    End Function

    ''' <summary>
    ''' Resets the validity sort order.
    ''' </summary>
    Public Function ResetValiditySortOrder(ByVal GCommit As Boolean) As Boolean
        ResetValiditySortOrder = MTicket.ResetValiditySortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given price groups through MPriceGroup.
    ''' </summary>
    Public Function UpdatePriceGroupSortOrder(ByVal PriceGroups As List(Of GPriceGroup), ByVal GCommit As Boolean) As Boolean
        UpdatePriceGroupSortOrder = MPriceGroup.UpdatePriceGroupSortOrder(PriceGroups, GCommit)
    End Function

    ''' <summary>
    ''' Resets the price group sort order.
    ''' </summary>
    Public Function ResetPriceGroupSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetPriceGroupSortOrder = MPriceGroup.ResetPriceGroupSortOrder(GCommit)
    End Function


    ''' <summary>
    ''' Saves the order of the given tickets.
    ''' </summary>
    Public Function UpdateTicketSortOrder(ByVal Tickets As List(Of GTicket), ByVal GCommit As Boolean) As Boolean
        UpdateTicketSortOrder = MTicket.UpdateTicketSortOrder(Tickets, GCommit)
    End Function

    ''' <summary>
    ''' Resets the ticket sort order.
    ''' </summary>
    Public Function ResetTicketSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetTicketSortOrder = MTicket.ResetTicketSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given contract customers.
    ''' </summary>
    Public Function UpdateContractCustomerSortOrder(ByVal ContractCustomers As List(Of GContractCustomer), ByVal GCommit As Boolean) As Boolean
        UpdateContractCustomerSortOrder = MContractCustomer.UpdateContractCustomerSortOrder(ContractCustomers, GCommit)
    End Function

    ''' <summary>
    ''' Resets the contract customer sort order.
    ''' </summary>
    Public Function ResetContractCustomerSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetContractCustomerSortOrder = MContractCustomer.ResetContractCustomerSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given payment types.
    ''' </summary>
    Public Function UpdatePaymentTypeSortOrder(ByVal PaymentTypes As List(Of GPaymentType), ByVal GCommit As Boolean) As Boolean
        UpdatePaymentTypeSortOrder = MPayment.UpdatePaymentTypeSortOrder(PaymentTypes, GCommit)
    End Function

    ''' <summary>
    ''' Resets the payment type sort order.
    ''' </summary>
    Public Function ResetPaymentTypeSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetPaymentTypeSortOrder = MPayment.ResetPaymentTypeSortOrder(GCommit)
    End Function

    ''' <summary>
    ''' Saves the order of the given cash desk models.
    ''' </summary>
    Public Function UpdateCashDeskModelSortOrder(ByVal CashDeskModels As List(Of GCashDeskModel), ByVal GCommit As Boolean) As Boolean
        UpdateCashDeskModelSortOrder = MCashDesk.UpdateCashDeskModelSortOrder(CashDeskModels, GCommit)
    End Function

    ''' <summary>
    ''' Resets the cash desk model sort order.
    ''' </summary>
    Public Function ResetCashDeskModelSortOrder(ByVal GCommit As Boolean) As Boolean
        ResetCashDeskModelSortOrder = MCashDesk.ResetCashDeskModelSortOrder(GCommit)
    End Function
    ''' <summary>
    ''' Builds an ORDER BY clause for a data type, with an optional table alias. Example: alias "t",
    ''' products, representation ERCodeName give " ORDER BY t.Code,t.MinUnit,t.Label".
    ''' </summary>
    Public Function OrderByClause(ByVal companyCode As GBString, ByVal dataType As EDataType, Optional ByVal aliasTable As String = "") As String
        Dim OrderByString As String = String.Empty
        Dim BOrderBy As String
        If Not String.IsNullOrEmpty(aliasTable) Then
            aliasTable = aliasTable & "."
        End If

        Dim dataPresentationCurrentLabel As GDataPresentation = GDataProxy.GetDataPresentation(companyCode.Value, dataType)
        ' B2B customers sort on Name and everything else on Label; products also sort on MinUnit
        ' after Code.
        Dim label As String = IIf(dataType = EDataType.EDTB2BCustomer, aliasTable & "Name", aliasTable & "Label")
        BOrderBy = IIf(dataType = EDataType.EDTProduct, aliasTable & "Code," & aliasTable & "MinUnit", aliasTable & "Code")
        If Not GBasic.GGBasic.IsNewCashDesk Then

            ' Cash desks that are not new always sort by code, then label.
            Return " ORDER BY " & BOrderBy & "," & label
        Else
            If dataPresentationCurrentLabel IsNot Nothing Then

                ' A representation without a case, or a sort order that is neither representation
                ' nor custom, leaves the clause empty.
                If dataPresentationCurrentLabel.SortOrder = ESortOrder.ESORepresentation Then
                    Select Case dataPresentationCurrentLabel.Representation
                        Case ERepresentation.ERName
                            OrderByString = " ORDER BY " & label
                        Case ERepresentation.ERNameCode
                            OrderByString = " ORDER BY " & label & "," & BOrderBy
                        Case ERepresentation.ERCodeName
                            OrderByString = " ORDER BY " & BOrderBy & "," & label
                    End Select

                ElseIf dataPresentationCurrentLabel.SortOrder = ESortOrder.ESOCustom Then
                    ' Custom order sorts on the SortOrder column first, then on code and label.
                    OrderByString = " ORDER BY " & aliasTable & "SortOrder," & BOrderBy & "," & label
                End If
            Else
                ' Without a data presentation, new cash desks sort by label, then code.
                OrderByString = " ORDER BY " & label & "," & BOrderBy
            End If
            Return OrderByString
        End If
    End Function

    Public Function UpdateMainLabelsFromLocalized(ByVal language As EListLanguage) As Boolean
        ' Copies localized labels of the language into the main labels, through MLocalizedLabel.
        Return MLocalizedLabel.UpdateMainLabelsFromLocalized(language)
    End Function

    Public Function GetLanguagesInUse() As EListLanguage()
        ' Returns the languages that MLocalizedLabel reports as in use.
        Return MLocalizedLabel.GetLanguagesInUse()
    End Function

    Public Function GetGroupFromTicket(ByVal ticket As GTicketCodeUsage, ByVal GroupType As EGroupTypeCode) As List(Of GGroup)
        ' Returns the groups of the given type that contain the ticket.
        Return MTicketGroup.GetGroupFromTicket(ticket, GroupType)
    End Function

    Public Function FindPeriodWithDate(ByVal ValidityDate As GBDate, ByVal periodType As GPeriodType,
                                       ByRef period As GPeriod) As Boolean
        ' Returns in period the period of the period type that contains the date.
        Return MPlanning.FindPeriodWithDate(ValidityDate, periodType, period)
    End Function

    Public Function FindMsgDatabaseDescriptor(ByVal type As EDatabaseDescriptor) As String
        ' Database descriptor texts are read from message domain 80.
        Return MMessage.FindMessage(80, type)
    End Function

    Public Function AddLinkInvoiceGroup(ByVal ContractCustomer_CompanyCode As GBString, ByVal ContractCustomer_Code As GBString, ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        ' Links a group to a contract customer through MContractCustomer; GCommit is passed on
        ' unchanged.
        Return MContractCustomer.AddLinkInvoiceGroup(ContractCustomer_CompanyCode, ContractCustomer_Code, Group, GCommit)
    End Function

    ''' <summary>
    ''' Copies the rows of one price group into a temporary table: the table with groups when
    ''' WithGroup is True, otherwise the plain list.
    ''' </summary>
    Public Function PrepareDataPriceGroupPeriodList(ByVal PG_Code As GBasic.GBString, ByVal WithGroup As Boolean) As Boolean
        Dim ok As Boolean = False
        If WithGroup Then
            Dim sSQL As String
            sSQL = "DROP TABLE TmpPGroupTicketList"
            ' The old table is dropped first and a failed drop is ignored, so it does not matter
            ' whether the table existed; ok reflects only the copy.
            GGlobal.MDB.ExecuteQuery(sSQL)
            sSQL = "SELECT PGroupTicketList.* INTO TmpPGroupTicketList FROM PGroupTicketList WHERE PGroupTicketList.PriceGroup_Code" & PG_Code.VBtoSQLEgal
            ok = GGlobal.MDB.ExecuteQuery(sSQL)
            sSQL = "SELECT PriceGroup_Code FROM TmpPGroupTicketList"
            Dim rs As GMDBResultSet = Nothing
            Dim nbr As Integer
            GGlobal.MDB.ExecuteQueryWithResult(sSQL, rs, nbr)
        Else
            Dim sSQL As String
            sSQL = "DROP TABLE TmpPriceGroupList"
            ' Same steps for the price group list without groups.
            GGlobal.MDB.ExecuteQuery(sSQL)
            sSQL = "SELECT PriceGroupList.* INTO TmpPriceGroupList FROM PriceGroupList WHERE PriceGroupList.PriceGroup_Code" & PG_Code.VBtoSQLEgal
            ok = GGlobal.MDB.ExecuteQuery(sSQL)
            sSQL = "SELECT PriceGroup_Code FROM TmpPriceGroupList"
            Dim rs As GMDBResultSet = Nothing
            Dim nbr As Integer
            GGlobal.MDB.ExecuteQueryWithResult(sSQL, rs, nbr)
        End If
        Return ok
    End Function

    Public Function GetCashiersWithExportMailAlert(ByVal CompanyCode As GBString, ByVal AlertType As GCashier.EMailAdvertType) As List(Of GCashier)
        ' Cashiers who receive mail alerts of kind EXPORT; the three methods below differ only in
        ' the kind: DTA, COMPTA and RIDE.
        Return GGlobal.MCashier.GetCashiersPerMailAlert(CompanyCode, "EXPORT", AlertType)
    End Function

    Public Function GetCashiersWithDTAMailAlert(ByVal CompanyCode As GBString, ByVal AlertType As GCashier.EMailAdvertType) As List(Of GCashier)
        ' Cashiers who receive mail alerts of kind DTA.
        Return GGlobal.MCashier.GetCashiersPerMailAlert(CompanyCode, "DTA", AlertType)
    End Function

    Public Function GetCashiersWithComptaMailAlert(ByVal CompanyCode As GBString, ByVal AlertType As GCashier.EMailAdvertType) As List(Of GCashier)
        ' Cashiers who receive mail alerts of kind COMPTA.
        Return GGlobal.MCashier.GetCashiersPerMailAlert(CompanyCode, "COMPTA", AlertType)
    End Function

    Public Function GetCashiersWithRideMailAlert(ByVal CompanyCode As GBString, ByVal AlertType As GCashier.EMailAdvertType) As List(Of GCashier)
        ' Cashiers who receive mail alerts of kind RIDE.
        Return GGlobal.MCashier.GetCashiersPerMailAlert(CompanyCode, "RIDE", AlertType)
    End Function

    Public Function UpdateContractCustomerPadTable(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), filtersFromInfoList As Dictionary(Of String, GBString), sortDirections As Dictionary(Of String, ESortDirection), currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, limitedIds As GCollectionGBString) As Boolean
        ' Fills table with one page of contract customers that match the filters and sorts, and
        ' returns the filtered count in filteredObjectsNumber.
        Return MContractCustomer.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    Public Function GetTotalContractCustomersNumber(companyCode As GBString) As Integer
        ' Total number of contract customers of the company, before filters.
        Return MContractCustomer.GetTotalObjectsNumber(companyCode)
    End Function

    Public Function GetContractCustomersPadPage(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), filtersFromInfoList As Dictionary(Of String, GBString), sortDirections As Dictionary(Of String, ESortDirection), id As String, limitedIds As GCollectionGBString) As Integer
        ' Returns the page number on which the contract customer with this id appears under the
        ' same filters and sorts.
        Return MContractCustomer.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, sortDirections, id, limitedIds)
    End Function

    Public Function UpdatePriceGroupPadTable(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), sortDirections As Dictionary(Of String, ESortDirection), currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, limitedIds As GCollectionGBString) As Boolean
        ' Price group version of the paged table; it has no info list filters.
        Return MPriceGroup.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    Public Function GetTotalPriceGroupsNumber(companyCode As GBString) As Integer
        ' Total number of price groups of the company.
        Return MPriceGroup.GetTotalObjectsNumber(companyCode)
    End Function

    Public Function GetPriceGroupsPadPage(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), sortDirections As Dictionary(Of String, ESortDirection), id As String, limitedIds As GCollectionGBString) As Integer
        ' Page on which the price group with this id appears.
        Return MPriceGroup.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, sortDirections, id, limitedIds)
    End Function

    Public Function UpdateTicketPadTable(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), filtersFromInfoList As Dictionary(Of String, GBString), filtersFromStartDouble As Dictionary(Of String, GBDouble), filtersFromEndDouble As Dictionary(Of String, GBDouble), sortDirections As Dictionary(Of String, ESortDirection), currentPageNumber As Integer, ByRef table As DataTable, ByRef filteredObjectsNumber As Integer, limitedIds As GCollectionGBString) As Boolean
        ' Ticket version of the paged table, with extra start and end numeric filters.
        Return MTicket.UpdateObjectsPadTable(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, currentPageNumber, table, filteredObjectsNumber, limitedIds)
    End Function

    Public Function GetTotalTicketsNumber(companyCode As GBString) As Integer
        ' Total number of tickets of the company.
        Return MTicket.GetTotalObjectsNumber(companyCode)
    End Function

    Public Function GetTicketsPadPage(companyCode As GBString, cashDeskCode As GBString, filtersFromString As Dictionary(Of String, GBString), filtersFromInfoList As Dictionary(Of String, GBString), filtersFromStartDouble As Dictionary(Of String, GBDouble), filtersFromEndDouble As Dictionary(Of String, GBDouble), sortDirections As Dictionary(Of String, ESortDirection), id As String, limitedIds As GCollectionGBString) As Integer
        ' Page on which the ticket with this id appears under the same filters and sorts.
        Return MTicket.GetObjectsPadPage(companyCode, cashDeskCode, filtersFromString, filtersFromInfoList, filtersFromStartDouble, filtersFromEndDouble, sortDirections, id, limitedIds)
    End Function
End Class
