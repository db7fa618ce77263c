' Represents one contract customer record (table ContractCustomer) that is identified by its
' company code and code. It also builds the pick lists that screens use to choose such customers.
' The shared MakeItemList* functions build a SELECT, take their ordering from the company's data
' presentation through GetOrderBy, and hand the result to GItemList.MakeListCodeAndCompany. The
' instance methods first run a local validation step and only then delegate to the
' MContractCustomer data layer, passing the instance itself so the data layer can read from or
' fill its fields. Errors are reported through GDI.Error.Init rather than by exceptions, so
' callers must check the Boolean results.
Imports GDevice
Imports GSafe
Imports GBasic

''' <summary>
''' Holds every column as a wrapper object (GBString, GBBoolean, GBDate, GBEnum) plus a few plain
''' values. Each property returns the stored wrapper itself and its setter replaces it, so the
''' MContractCustomer functions read and write the record through these properties.
''' </summary>
<Serializable()> Public Class GContractCustomer
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGContractCustomer

    ''' <summary>
    ''' CompanyCode and Code together form the key of a record; the queries below always filter on
    ''' CompanyCode, and GetInvoiceGroups pairs both with ContractCustomer_Code.
    ''' </summary>
    Dim mvarCompanyCode As New GBString        'copie de la variable locale
    Dim mvarCode As New GBString               'copie de la variable locale
    Dim mvarName As New GBString               'copie de la variable locale
    Dim mvarAddress1 As New GBString           'copie de la variable locale
    Dim mvarAddress2 As New GBString           'copie de la variable locale
    Dim mvarAddress3 As New GBString           'copie de la variable locale
    Dim mvarPostCode As New GBString           'copie de la variable locale
    Dim mvarTown As New GBString               'copie de la variable locale
    Dim mvarCountry As New GBString            'copie de la variable locale
    Dim mvarTelephonNumber As New GBString     'copie de la variable locale
    Dim mvarFaxNumber As New GBString          'copie de la variable locale
    Dim mvarMail As New GBString               'copie de la variable locale
    Dim mvarContactName As New GBString        'copie de la variable locale
    Dim mvarContactSurName As New GBString     'copie de la variable locale
    Dim mvarContactJob As New GBString         'copie de la variable locale
    Dim mvarExternRef As New GBString          'copie de la variable locale
    Dim mvarActivityCode As New GBString       'copie de la variable locale
    Dim mvarLegalStatus As New GBString        'copie de la variable locale
    Dim mvarComment As New GBString            'copie de la variable locale
    ''' <summary>
    ''' Each reference to another coded item is stored as a pair, the referenced item's company code
    ''' and its code, matching column pairs such as CustomerType_CompanyCode and CustomerType in
    ''' MakeItemListFromCustomerType.
    ''' </summary>
    Dim mvarCustomerType_CompanyCode As New GBString    'copie de la variable locale
    Dim mvarCustomerType As New GBString       'copie de la variable locale
    Dim mvarDateOfPayment_CompanyCode As New GBString   'copie de la variable locale
    Dim mvarDateOfPayment As New GBString      'copie de la variable locale
    Dim mvarDateOfPaymentType_CompanyCode As New GBString   'copie de la variable locale
    Dim mvarDateOfPaymentType As New GBString  'copie de la variable locale
    Dim mvarBillingPeriod_CompanyCode As New GBString   'copie de la variable locale
    Dim mvarBillingPeriod As New GBString      'copie de la variable locale
    Dim mvarDefaultPayment_CompanyCode As New GBString  'copie de la variable locale
    Dim mvarDefaultPayment As New GBString     'copie de la variable locale
    Dim mvarNationality_CompanyCode As New GBString 'copie de la variable locale
    Dim mvarNationality As New GBString        'copie de la variable locale
    ''' <summary>
    ''' The constructor sets CashDeskPayment to True and the other three flags below to False.
    ''' </summary>
    Dim mvarCashDeskPayment As New GBBoolean 'copie de la variable locale
    Dim mvarNumberOfVoucher As New GBBoolean
    Dim mvarOrderEntry As New GBBoolean
    Dim mvarInvoicingWithGroup As New GBBoolean
    ''' <summary>
    ''' A plain enum value rather than a wrapper; a new instance starts at ECCUTNone.
    ''' </summary>
    Dim mvarContractType As GDeclaration.EContractCUType 'copie de la variable locale
    ''' <summary>
    ''' The code, company code and type of this triple are passed together to GDI.FindCalendar in
    ''' ValidateContractCustomerSale; an empty code means no calendar check at all.
    ''' </summary>
    Dim mvarActCalendar_Code As New GBString
    Dim mvarActCalendar_CompanyCode As New GBString
    Dim mvarActCalendar_Type As New GBEnum
    ''' <summary>
    ''' A plain Byte that the constructor sets to 0; nothing in this class reads it.
    ''' </summary>
    Dim mvarStatus As Byte
    ''' <summary>
    ''' When this is False, ValidateContractCustomerSale returns False at once without raising an
    ''' error.
    ''' </summary>
    Dim mvarValid As New GBBoolean
    ''' <summary>
    ''' The constructor stamps both dates with the current time; ValidateUpdate restamps only
    ''' UpdateDate.
    ''' </summary>
    Dim mvarInsertDate As New GBDate
    Dim mvarUpdateDate As New GBDate

    ''' <summary>
    ''' A second set of address and contact fields; MakeItemListWithMail treats BMail as an
    ''' alternative to Mail when it decides whether a customer can receive mail.
    ''' </summary>
    Dim mvarBAddress1 As New GBString           'copie de la variable locale
    Dim mvarBAddress2 As New GBString           'copie de la variable locale
    Dim mvarBAddress3 As New GBString           'copie de la variable locale
    Dim mvarBPostCode As New GBString           'copie de la variable locale
    Dim mvarBTown As New GBString               'copie de la variable locale
    Dim mvarBCountry As New GBString            'copie de la variable locale
    Dim mvarBTelephonNumber As New GBString     'copie de la variable locale
    Dim mvarBFaxNumber As New GBString          'copie de la variable locale
    Dim mvarBMail As New GBString               'copie de la variable locale
    Dim mvarBContactName As New GBString        'copie de la variable locale
    Dim mvarGroup_Code As New GBString       'copie de la variable locale
    Dim mvarGroup_CompanyCode As New GBString    'copie de la variable locale
    Dim mvarGroup_Type As New GBString       'copie de la variable locale

    ''' <summary>
    ''' The PaymentGroup, Account, ExternalRef and DunningDate fields are not touched by the
    ''' constructor and keep the state their wrappers had when they were created.
    ''' </summary>
    Dim mvarPaymentGroup_Code As New GBString 'copie de la variable locale
    Dim mvarPaymentGroup_CompanyCode As New GBString 'copie de la variable locale
    Dim mvarPaymentGroup_Type As New GBString 'copie de la variable locale

    Dim mvarContract_CompanyCode As New GBString
    Dim mvarContract_Code As New GBString
    Dim mvarAccountCompanyCode As New GBString
    Dim mvarAccountCode As New GBString
    Dim mvarTaxID As New GBString   'copie de la variable locale
    Dim mvarDeliveryNoteValid As New GBBoolean
    ''' <summary>
    ''' Two plain enum values that the constructor sets to EDNPNone; DeliveryNoteCopyQuantity starts
    ''' at 0.
    ''' </summary>
    Dim mvarSmallDeliveryNote As GDeclaration.EDeliveryNoteProperties
    Dim mvarBigDeliveryNote As GDeclaration.EDeliveryNoteProperties
    Dim mvarDeliveryNoteCopyQuantity As Integer
    ''' <summary>
    ''' ExternalRef and ExternRef are two separate fields with their own properties; nothing in this
    ''' class links them.
    ''' </summary>
    Dim mvarExternalRef As New GBString
    ''' <summary>
    ''' A plain Long that the constructor does not set, so it starts at zero.
    ''' </summary>
    Dim mvarSortOrder As Long
    Private mvarDunningDate_CompanyCode As New GBString
    Private mvarDunningDate_Code As New GBString
    Dim mvarRideContract_Code As New GBString
    Dim mvarRideContract_CompanyCode As New GBString

    ''' <summary>
    ''' The constructor defaults this flag to True.
    ''' </summary>
    Dim mvarTermPaymentForInternet As New GBBoolean
    ''' <summary>
    ''' Builds the pick list with the code shown; WithSuppliers is passed to
    ''' Company.ConfigCodeToSQLEgal and widens or narrows which company codes match.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeItemList_(Company, WithSuppliers, True)
    End Function
    ''' <summary>
    ''' Same list as MakeItemList, but with displayCode False.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Return MakeItemList_(Company, WithSuppliers, False)
    End Function
    ''' <summary>
    ''' Returns True only when the company presents B2B customers as code then name. It writes the
    ''' ORDER BY columns into orderByQuery, which is ByRef. When there is no presentation, or the
    ''' representation matches none of the three cases, orderByQuery keeps the caller's value, which
    ''' is "Name" in every caller here.
    ''' </summary>
    Private Shared Function GetOrderBy(ByVal companyCode As GBString, ByRef orderByQuery As String) As Boolean
        Dim asc As Boolean
        Dim dataPresentation As GDataPresentation

        ' The presentation is looked up per company and per data type, so two companies can sort
        ' the same table differently.
        dataPresentation = GDataProxy.GetDataPresentation(companyCode.Value, GDeclaration.EDataType.EDTB2BCustomer)
        ' The default covers a missing presentation, giving an order flag of False.
        asc = False
        If Not dataPresentation Is Nothing Then
            ' For example, ERNameCode gives asc False and the order "Name, Code", while ERCodeName
            ' gives asc True and the order "Code, Name".
            asc = (dataPresentation.Representation = GDeclaration.ERepresentation.ERCodeName)
            Select Case dataPresentation.Representation
                Case GDeclaration.ERepresentation.ERName
                    orderByQuery = "Name"
                Case GDeclaration.ERepresentation.ERCodeName
                    orderByQuery = "Code, Name"
                Case GDeclaration.ERepresentation.ERNameCode
                    orderByQuery = "Name, Code"
            End Select
        End If
        Return asc
    End Function
    ''' <summary>
    ''' Lists Code, CompanyCode and Name for the given company's configuration. The sort is resolved
    ''' through GetOrderBy, and CompanyCode is always appended as the last sort key, so rows that
    ''' tie on the presentation columns come out in a fixed order.
    ''' </summary>
    Public Shared Function MakeItemList_(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean) As GBasic.GItemList
        ' This default stays in place when GetOrderBy finds no matching representation.
        Dim sort As String = "Name"
        Dim asc As Boolean = GetOrderBy(Company.Code, sort)
        ' With an ERCodeName presentation the query ends in "ORDER BY Code, Name, CompanyCode" and
        ' asc is True. The company flag tells the list builder whether rows from other companies
        ' can appear.
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, asc, Company.IsOtherConfigSuppliers(), "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" + Company.ConfigCodeToSQLEgal(WithSuppliers) + " ORDER BY " + sort + ", CompanyCode", "Code", "CompanyCode", "Name", displayCode, 5)
    End Function
    ''' <summary>
    ''' Lists customers of every company with no WHERE clause. The sort comes from the presentation
    ''' of the current company, GDI.CompanyCode, and codes are always displayed.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        Dim sort As String = "Name"
        Dim asc As Boolean = GetOrderBy(GDI.CompanyCode, sort)
        ' The company flag is True only when more than one company exists, for example False when
        ' GDI.NumberOfCompany is 1.
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, asc, GDI.NumberOfCompany > 1, "SELECT Code, CompanyCode, Name FROM ContractCustomer ORDER BY " + sort + ", CompanyCode", "Code", "CompanyCode", "Name", True, 5)
    End Function
    ''' <summary>
    ''' Splits the customers on whether any mail column holds a value. With e_mailable True a
    ''' customer matches when Mail or BMail is not NULL; with False it matches only when both are
    ''' NULL. Every customer of the company therefore falls into exactly one of the two lists.
    ''' </summary>
    Public Shared Function MakeItemListWithMail(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean, ByVal e_mailable As Boolean) As GBasic.GItemList
        Dim sort As String = "Name"
        Dim asc As Boolean = GetOrderBy(Company.Code, sort)
        Dim query As String = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" + Company.ConfigCodeToSQLEgal(WithSuppliers)

        ' The OR is wrapped in parentheses so that it binds inside the preceding AND on
        ' CompanyCode.
        If e_mailable Then
            query += " AND (Mail IS NOT NULL OR BMail IS NOT NULL)"
        Else
            ' Only SQL NULL counts as missing here; a column holding an empty text still counts as
            ' present.
            query += " AND Mail IS NULL AND BMail IS NULL"
        End If

        query += " ORDER BY " + sort + ", CompanyCode"
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, asc, Company.IsOtherConfigSuppliers(), query, "Code", "CompanyCode", "Name", displayCode, 5)
    End Function
    ''' <summary>
    ''' Lists only customers whose InvoicingWithGroup flag is set. It has no ORDER BY clause, passes
    ''' False as the order flag and always displays codes.
    ''' </summary>
    Public Shared Function MakeItemListWithInvoicingWithGroup(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim Query As String

        ' The True literal is rendered through VBtoSQL for MDB.BaseType, so the boolean matches
        ' how the current database type stores it.
        Query = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" + Company.ConfigCodeToSQLEgal(WithSuppliers) +
            " AND InvoicingWithGroup=" + New GBBoolean(True).VBtoSQL(MDB.BaseType)
        ' The rows come back in whatever order the database returns them, because the query has no
        ' ORDER BY clause.
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, False, Company.IsOtherConfigSuppliers(), Query, "Code", "CompanyCode", "Name", True, 5)
    End Function
    ''' <summary>
    ''' Filters the customers on a customer type given as a company code and code pair. When either
    ''' part is empty, the function instead returns the customers that have no type at all.
    ''' </summary>
    Public Shared Function MakeItemListFromCustomerType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean,
                                                        ByVal displayCode As Boolean,
                                                        ByVal contractCustomerTypeCompanyCode As GBString, ByVal contractCustomerTypeCode As GBString) As GBasic.GItemList
        Dim sort As String = "Name"
        Dim asc As Boolean = GetOrderBy(Company.Code, sort)
        Dim query As String = "SELECT Code, CompanyCode, Name FROM ContractCustomer WHERE CompanyCode" + Company.ConfigCodeToSQLEgal(WithSuppliers)
        ' Both parts must be non-empty to filter on a type; for example, a type code with an empty
        ' company code falls into the IS NULL branch.
        If Not String.IsNullOrEmpty(contractCustomerTypeCompanyCode.Value) AndAlso Not String.IsNullOrEmpty(contractCustomerTypeCode.Value) Then
            query += " AND CustomerType_CompanyCode" + contractCustomerTypeCompanyCode.VBtoSQLEgal
            query += " AND CustomerType" + contractCustomerTypeCode.VBtoSQLEgal
        Else
            ' Both columns must be NULL, so a row with only one of the two set matches neither
            ' branch.
            query += " AND CustomerType_CompanyCode IS NULL"
            query += " AND CustomerType IS NULL"
        End If

        query += " ORDER BY " + sort + ", CompanyCode"
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, asc, Company.IsOtherConfigSuppliers(), query, "Code", "CompanyCode", "Name", displayCode, 5)
    End Function
    ''' <summary>
    ''' Runs ValidateAddNew and, only if it passes, inserts the record through the data layer. On a
    ''' validation failure nothing is written and the error has already been raised. GCommit is
    ''' passed on by reference to the data layer call.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim returnValue As Boolean

        ' Validation does not touch InsertDate or UpdateDate, so the stored values are the ones
        ' set at construction or by the caller.
        returnValue = ValidateAddNew()
        If returnValue Then
            returnValue = MContractCustomer.AddNewContractCustomer(Me, GCommit)
        End If

        Return returnValue
    End Function
    ''' <summary>
    ''' Passes this instance as the record to fill from the row keyed by CompanyCode and Code; the
    ''' Boolean result comes straight from the data layer.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBString, ByVal Code As GBString) As Boolean
        Return MContractCustomer.FindContractCustomer(CompanyCode, Code, Me)
    End Function
    ''' <summary>
    ''' A shared lookup that returns a collection built by the data layer rather than filling an
    ''' instance.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GBasic.GGenericCollection(Of GContractCustomer)
        Return MContractCustomer.FindContractCustomerByExternalRef(ExternalRef)
    End Function
    ''' <summary>
    ''' Marked obsolete; it behaves like the two-argument overload with WithSuppliers set to True.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirst(ByVal CompanyCode As GBString) As Boolean
        Dim company As GCompany

        ' An unknown company code returns False before the data layer is called, and no error is
        ' raised here.
        company = GCompany.GetCompanyByCode(CompanyCode.Value)
        If company Is Nothing Then
            Return False
        End If

        Return MContractCustomer.FindFirstContractCustomer(company, True, Me)
    End Function
    ''' <summary>
    ''' Resolves the company from its code, then asks the data layer for the first customer of that
    ''' company, filling this instance.
    ''' </summary>
    Public Function FindFirst(ByVal CompanyCode As GBString, ByVal WithSuppliers As Boolean) As Boolean
        Dim Company As GCompany

        Company = GCompany.GetCompanyByCode(CompanyCode.Value)
        If Company Is Nothing Then
            Return False
        End If

        Return MContractCustomer.FindFirstContractCustomer(Company, WithSuppliers, Me)
    End Function
    ''' <summary>
    ''' Passes this instance to the data layer's next-record call; no company or filter is given
    ''' here.
    ''' </summary>
    Public Function FindNext() As Boolean
        Return MContractCustomer.FindNextContractCustomer(Me)
    End Function
    ''' <summary>
    ''' ValidateDelete has no conditions, so the data layer is always called and its result becomes
    ''' the result.
    ''' </summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim returnValue As Boolean

        returnValue = ValidateDelete()
        If returnValue Then
            returnValue = MContractCustomer.DeleteContractCustomer(Me, GCommit)
        End If

        Return returnValue
    End Function
    ''' <summary>
    ''' Runs ValidateUpdate, which also stamps UpdateDate, then writes the record. When validation
    ''' fails, neither the date nor the database changes.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Dim returnValue As Boolean

        returnValue = ValidateUpdate()
        If returnValue Then
            returnValue = MContractCustomer.UpdateContractCustomer(Me, GCommit)
        End If

        Return returnValue
    End Function
    ''' <summary>
    ''' Hands this instance to the data layer to remove its invoice group links; no validation runs
    ''' first.
    ''' </summary>
    Public Function DeleteAllInvoiceGroups(ByVal GCommit As Boolean) As Boolean
        Return MContractCustomer.DeleteAllInvoiceGroups(Me, GCommit)
    End Function
    ''' <summary>
    ''' Links a group to this customer through its key, CompanyCode and Code, which must already be
    ''' set.
    ''' </summary>
    Public Function AddLinkInvoiceGroup(ByVal Group As GGroup, ByVal GCommit As Boolean) As Boolean
        Return MContractCustomer.AddLinkInvoiceGroup(Me.CompanyCode, Me.Code, Group, GCommit)
    End Function
    ''' <summary>
    ''' Read by no code in this class; its default is set in the constructor.
    ''' </summary>
    Public Property TermPaymentForInternet() As GBasic.GBBoolean
        Get
            Return Me.mvarTermPaymentForInternet
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            Me.mvarTermPaymentForInternet = Value
        End Set
    End Property
    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal value As Long)
            mvarSortOrder = value
        End Set
    End Property
    ''' <summary>
    ''' Separate from ExternRef further down; FindByExternalRef takes its value as a parameter
    ''' rather than reading this property.
    ''' </summary>
    Public Property ExternalRef() As GBString
        Get
            Return mvarExternalRef
        End Get
        Set(ByVal Value As GBString)
            mvarExternalRef = Value
        End Set
    End Property
    ''' <summary>
    ''' A plain Integer count that starts at 0.
    ''' </summary>
    Public Property DeliveryNoteCopyQuantity() As Integer
        Get
            Return mvarDeliveryNoteCopyQuantity
        End Get
        Set(ByVal Value As Integer)
            mvarDeliveryNoteCopyQuantity = Value
        End Set
    End Property
    Public Property BigDeliveryNote() As GDeclaration.EDeliveryNoteProperties
        Get
            Return mvarBigDeliveryNote
        End Get
        Set(ByVal Value As GDeclaration.EDeliveryNoteProperties)
            mvarBigDeliveryNote = Value
        End Set
    End Property
    Public Property SmallDeliveryNote() As GDeclaration.EDeliveryNoteProperties
        Get
            Return mvarSmallDeliveryNote
        End Get
        Set(ByVal Value As GDeclaration.EDeliveryNoteProperties)
            mvarSmallDeliveryNote = Value
        End Set
    End Property
    Public Property DeliveryNoteValid() As GBBoolean
        Get
            Return Me.mvarDeliveryNoteValid
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarDeliveryNoteValid = Value
        End Set
    End Property

    Public Property UpdateDate() As GBDate
        Get
            Return Me.mvarUpdateDate
        End Get
        Set(ByVal Value As GBDate)
            Me.mvarUpdateDate = Value
        End Set
    End Property
    Public Property InsertDate() As GBDate
        Get
            Return Me.mvarInsertDate
        End Get
        Set(ByVal Value As GBDate)
            Me.mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Gates ValidateContractCustomerSale; a False value makes that check fail at once.
    ''' </summary>
    Public Property Valid() As GBBoolean
        Get
            Return Me.mvarValid
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarValid = Value
        End Set
    End Property
    Public Property OrderEntry() As GBBoolean
        Get
            Return Me.mvarOrderEntry
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarOrderEntry = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Return Me.mvarStatus
        End Get
        Set(ByVal Value As Byte)
            Me.mvarStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Part of the calendar triple used by ValidateContractCustomerSale.
    ''' </summary>
    Public Property ActCalendar_CompanyCode() As GBString
        Get
            Return Me.mvarActCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarActCalendar_CompanyCode = Value
        End Set

    End Property
    ''' <summary>
    ''' A non-empty code makes ValidateContractCustomerSale look up the calendar and its period for
    ''' the current date.
    ''' </summary>
    Public Property ActCalendar_Code() As GBString
        Get
            Return Me.mvarActCalendar_Code
        End Get
        Set(ByVal Value As GBString)
            Me.mvarActCalendar_Code = Value
        End Set

    End Property

    ''' <summary>
    ''' Its Value is passed as the type argument of GDI.FindCalendar; the constructor sets it to 0.
    ''' </summary>
    Public Property ActCalendar_Type() As GBEnum
        Get
            Return Me.mvarActCalendar_Type
        End Get
        Set(ByVal Value As GBEnum)
            Me.mvarActCalendar_Type = Value
        End Set
    End Property

    Public Property Comment() As GBString
        Get
            Return Me.mvarComment
        End Get
        Set(ByVal Value As GBString)
            Me.mvarComment = Value
        End Set
    End Property
    Public Property LegalStatus() As GBString
        Get
            Return Me.mvarLegalStatus
        End Get
        Set(ByVal Value As GBString)
            Me.mvarLegalStatus = Value
        End Set
    End Property
    Public Property TaxID() As GBString
        Get
            Return Me.mvarTaxID
        End Get
        Set(ByVal Value As GBString)
            Me.mvarTaxID = Value
        End Set
    End Property
    Public Property ActivityCode() As GBString
        Get
            Return Me.mvarActivityCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarActivityCode = Value
        End Set
    End Property
    Public Property Group_CompanyCode() As GBasic.GBString
        Get
            Return Me.mvarGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarGroup_CompanyCode = Value
        End Set
    End Property
    Public Property Group_Type() As GBasic.GBString
        Get
            Return Me.mvarGroup_Type
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarGroup_Type = Value
        End Set
    End Property
    Public Property Group_Code() As GBasic.GBString
        Get
            Return Me.mvarGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarGroup_Code = Value
        End Set
    End Property
    Public Property PaymentGroup_CompanyCode() As GBasic.GBString
        Get
            Return Me.mvarPaymentGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarPaymentGroup_CompanyCode = Value
        End Set
    End Property
    Public Property PaymentGroup_Type() As GBasic.GBString
        Get
            Return Me.mvarPaymentGroup_Type
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarPaymentGroup_Type = Value
        End Set
    End Property
    Public Property PaymentGroup_Code() As GBasic.GBString
        Get
            Return Me.mvarPaymentGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarPaymentGroup_Code = Value
        End Set
    End Property
    Public Property ExternRef() As GBString
        Get
            Return Me.mvarExternRef
        End Get
        Set(ByVal Value As GBString)
            Me.mvarExternRef = Value
        End Set
    End Property
    Public Property ContactJob() As GBString
        Get
            Return Me.mvarContactJob
        End Get
        Set(ByVal Value As GBString)
            Me.mvarContactJob = Value
        End Set
    End Property

    Public Property ContactSurName() As GBString
        Get
            Return Me.mvarContactSurName
        End Get
        Set(ByVal Value As GBString)
            Me.mvarContactSurName = Value
        End Set
    End Property
    Public Property ContactName() As GBString
        Get
            Return Me.mvarContactName
        End Get
        Set(ByVal Value As GBString)
            Me.mvarContactName = Value
        End Set
    End Property
    Public Property Nationality_CompanyCode() As GBString
        Get
            Return Me.mvarNationality_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarNationality_CompanyCode = Value
        End Set
    End Property
    Public Property Nationality() As GBString
        Get
            Return Me.mvarNationality
        End Get
        Set(ByVal Value As GBString)
            Me.mvarNationality = Value
        End Set
    End Property
    ''' <summary>
    ''' Matched, together with CustomerType, by the filter in MakeItemListFromCustomerType.
    ''' </summary>
    Public Property CustomerType_CompanyCode() As GBString
        Get
            Return Me.mvarCustomerType_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarCustomerType_CompanyCode = Value
        End Set
    End Property
    Public Property CustomerType() As GBString
        Get
            Return Me.mvarCustomerType
        End Get
        Set(ByVal Value As GBString)
            Me.mvarCustomerType = Value
        End Set
    End Property
    Public Property DateOfPayment_CompanyCode() As GBString
        Get
            Return Me.mvarDateOfPayment_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDateOfPayment_CompanyCode = Value
        End Set
    End Property
    Public Property DateOfPayment() As GBString
        Get
            Return Me.mvarDateOfPayment
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDateOfPayment = Value
        End Set
    End Property

    Public Property DateOfPaymentType_CompanyCode() As GBString
        Get
            Return Me.mvarDateOfPaymentType_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDateOfPaymentType_CompanyCode = Value
        End Set
    End Property

    Public Property DateOfPaymentType() As GBString
        Get
            Return Me.mvarDateOfPaymentType
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDateOfPaymentType = Value
        End Set
    End Property
    Public Property BillingPeriod_CompanyCode() As GBString
        Get
            Return Me.mvarBillingPeriod_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBillingPeriod_CompanyCode = Value
        End Set
    End Property

    Public Property BillingPeriod() As GBString
        Get
            Return Me.mvarBillingPeriod
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBillingPeriod = Value
        End Set
    End Property
    Public Property DefaultPayment_CompanyCode() As GBString
        Get
            Return Me.mvarDefaultPayment_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDefaultPayment_CompanyCode = Value
        End Set
    End Property
    Public Property DefaultPayment() As GBString
        Get
            Return Me.mvarDefaultPayment
        End Get
        Set(ByVal Value As GBString)
            Me.mvarDefaultPayment = Value
        End Set
    End Property
    ''' <summary>
    ''' MakeItemListWithMail tests this column together with BMail.
    ''' </summary>
    Public Property Mail() As GBString
        Get
            Return Me.mvarMail
        End Get
        Set(ByVal Value As GBString)
            Me.mvarMail = Value
        End Set
    End Property
    Public Property FaxNumber() As GBString
        Get
            Return Me.mvarFaxNumber
        End Get
        Set(ByVal Value As GBString)
            Me.mvarFaxNumber = Value
        End Set
    End Property
    Public Property TelephonNumber() As GBString
        Get
            Return Me.mvarTelephonNumber
        End Get
        Set(ByVal Value As GBString)
            Me.mvarTelephonNumber = Value
        End Set
    End Property
    Public Property Country() As GBString
        Get
            Return Me.mvarCountry
        End Get
        Set(ByVal Value As GBString)
            Me.mvarCountry = Value
        End Set
    End Property
    Public Property Town() As GBString
        Get
            Return Me.mvarTown
        End Get
        Set(ByVal Value As GBString)
            Me.mvarTown = Value
        End Set
    End Property
    Public Property PostCode() As GBString
        Get
            Return Me.mvarPostCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarPostCode = Value
        End Set
    End Property
    Public Property Address3() As GBString
        Get
            Return Me.mvarAddress3
        End Get
        Set(ByVal Value As GBString)
            Me.mvarAddress3 = Value
        End Set
    End Property
    Public Property Address2() As GBString
        Get
            Return Me.mvarAddress2
        End Get
        Set(ByVal Value As GBString)
            Me.mvarAddress2 = Value
        End Set
    End Property
    Public Property Address1() As GBString
        Get
            Return Me.mvarAddress1
        End Get
        Set(ByVal Value As GBString)
            Me.mvarAddress1 = Value
        End Set
    End Property
    ''' <summary>
    ''' Required by Mandatory, but only checked when CompanyCode and Code are both present; ToString
    ''' also uses it.
    ''' </summary>
    Public Property Name() As GBString
        Get
            Return Me.mvarName
        End Get
        Set(ByVal Value As GBString)
            Me.mvarName = Value
        End Set
    End Property

    ''' <summary>
    ''' Half of the record key and required by Mandatory.
    ''' </summary>
    Public Property Code() As GBString
        Get
            Return Me.mvarCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Half of the record key and required by Mandatory; ToString also uses it to look up the data
    ''' presentation.
    ''' </summary>
    Public Property CompanyCode() As GBString
        Get
            Return Me.mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarCompanyCode = Value
        End Set
    End Property

    Public Property CashDeskPayment() As GBBoolean
        Get
            Return Me.mvarCashDeskPayment
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarCashDeskPayment = Value
        End Set
    End Property

    Public Property NumberOfVoucher() As GBBoolean
        Get
            Return Me.mvarNumberOfVoucher
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarNumberOfVoucher = Value
        End Set
    End Property

    ''' <summary>
    ''' Used as the filter in MakeItemListWithInvoicingWithGroup.
    ''' </summary>
    Public Property InvoicingWithGroup() As GBBoolean
        Get
            Return Me.mvarInvoicingWithGroup
        End Get
        Set(ByVal Value As GBBoolean)
            Me.mvarInvoicingWithGroup = Value
        End Set
    End Property

    Public Property ContractType() As GDeclaration.EContractCUType
        Get
            Return Me.mvarContractType
        End Get
        Set(ByVal Value As GDeclaration.EContractCUType)
            Me.mvarContractType = Value
        End Set
    End Property
    Public Property BContactName() As GBString
        Get
            Return Me.mvarBContactName
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBContactName = Value
        End Set
    End Property
    ''' <summary>
    ''' Treated by MakeItemListWithMail as a second mail column next to Mail.
    ''' </summary>
    Public Property BMail() As GBString
        Get
            Return Me.mvarBMail
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBMail = Value
        End Set
    End Property
    Public Property BFaxNumber() As GBString
        Get
            Return Me.mvarBFaxNumber
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBFaxNumber = Value
        End Set
    End Property
    Public Property BTelephonNumber() As GBString
        Get
            Return Me.mvarBTelephonNumber
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBTelephonNumber = Value
        End Set
    End Property
    Public Property BCountry() As GBString
        Get
            Return Me.mvarBCountry
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBCountry = Value
        End Set
    End Property
    Public Property BTown() As GBString
        Get
            Return Me.mvarBTown
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBTown = Value
        End Set
    End Property
    Public Property BPostCode() As GBString
        Get
            Return Me.mvarBPostCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBPostCode = Value
        End Set
    End Property
    Public Property BAddress3() As GBString
        Get
            Return Me.mvarBAddress3
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBAddress3 = Value
        End Set
    End Property
    Public Property BAddress2() As GBString
        Get
            Return Me.mvarBAddress2
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBAddress2 = Value
        End Set
    End Property
    Public Property BAddress1() As GBString
        Get
            Return Me.mvarBAddress1
        End Get
        Set(ByVal Value As GBString)
            Me.mvarBAddress1 = Value
        End Set
    End Property
    Public Property Contract_Code() As GBString
        Get
            Return Me.mvarContract_Code
        End Get
        Set(ByVal Value As GBString)
            Me.mvarContract_Code = Value
        End Set
    End Property
    Public Property Contract_CompanyCode() As GBString
        Get
            Return Me.mvarContract_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarContract_CompanyCode = Value
        End Set
    End Property

    Public Property AccountCode() As GBString
        Get
            Return Me.mvarAccountCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarAccountCode = Value
        End Set
    End Property
    Public Property AccountCompanyCode() As GBString
        Get
            Return Me.mvarAccountCompanyCode
        End Get
        Set(ByVal Value As GBString)
            Me.mvarAccountCompanyCode = Value
        End Set
    End Property
    Public Property DunningDate_CompanyCode() As GBasic.GBString
        Get
            Return Me.mvarDunningDate_CompanyCode
        End Get
        Set(value As GBasic.GBString)
            Me.mvarDunningDate_CompanyCode = value
        End Set
    End Property
    Public Property DunningDate_Code() As GBasic.GBString
        Get
            Return Me.mvarDunningDate_Code
        End Get
        Set(value As GBasic.GBString)
            Me.mvarDunningDate_Code = value
        End Set
    End Property
    Public Property RideContract_Code() As GBasic.GBString
        Get
            Return Me.mvarRideContract_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarRideContract_Code = Value
        End Set
    End Property
    Public Property RideContract_CompanyCode() As GBasic.GBString
        Get
            Return Me.mvarRideContract_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            Me.mvarRideContract_CompanyCode = Value
        End Set
    End Property

#Region "Validations"
    ''' <summary>
    ''' These values, starting at 0, are the error numbers passed to GDI.Error.Init together with
    ''' the EGDDGContractCustomer domain.
    ''' </summary>
    Private Enum Error_ As Integer
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryName
        EValidateActCalendar
        EValidateSale
    End Enum
    ''' <summary>
    ''' Checks the required fields and raises one error for each missing field it finds. CompanyCode
    ''' and Code are each checked on their own, so both errors can be raised together. Name is
    ''' checked only when the first two are present. For example, with CompanyCode and Name both
    ''' empty, only EMandatoryCompanyCode is raised and the result is False.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim valid As Boolean

        valid = True

        ' An empty text is treated as missing.
        If Me.mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGContractCustomer, Error_.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GContractCustomer", "Mandatory")
            valid = False
        End If

        If Me.mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGContractCustomer, Error_.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GContractCustomer", "Mandatory")
            valid = False
        End If

        ' The valid condition keeps a missing-name error from piling on top of key errors.
        If valid And Me.mvarName.Value = "" Then
            GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGContractCustomer, Error_.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GContractCustomer", "Mandatory")
            valid = False
        End If

        Return valid

    End Function

    Private Function ValidateActCalendar() As Boolean
        Dim valid As Boolean

        valid = True
        If Me.mvarActCalendar_CompanyCode.Value <> "" Then
        End If

        Return valid

    End Function
    ''' <summary>
    ''' Deletion has no preconditions at this level; the result is always True.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Return True
    End Function
    ''' <summary>
    ''' Used by Update: checks the required fields, then the calendar, and stamps the time last, so
    ''' a rejected update leaves UpdateDate as it was.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim valid As Boolean

        valid = Mandatory()

        If valid Then
            valid = ValidateActCalendar()
        End If

        ' UpdateDate returns the stored GBDate itself, so setting its Value changes this record
        ' before the data layer writes it.
        If valid Then
            Me.UpdateDate.Value = Now()
        End If

        Return valid

    End Function
    ''' <summary>
    ''' Used by AddNew; it runs the same checks as ValidateUpdate but leaves both dates as they are.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim valid As Boolean

        valid = Mandatory()
        If valid Then
            valid = ValidateActCalendar()
        End If

        Return valid

    End Function
    ''' <summary>
    ''' Decides whether this customer can be sold to now. An invalid record fails at once and raises
    ''' no error. A customer without a calendar code passes. Otherwise the calendar must exist and
    ''' have a period type covering the current date.
    ''' </summary>
    Public Function ValidateContractCustomerSale() As Boolean
        Dim currentDate As GBDate
        Dim myCalendar As GCalendar
        Dim myPeriodType As GPeriodType
        Dim valid As Boolean

        ' The calendar and period type objects are created up front because the lookups fill them
        ' rather than return new ones.
        currentDate = New GBDate
        myCalendar = New GCalendar
        myPeriodType = New GPeriodType
        valid = True

        ' The early return skips the calendar check and the error report.
        If Not Me.mvarValid.Value Then
            valid = False
            Return valid
        End If

        ' The date is taken once here, so the period lookup uses the moment of this call.
        currentDate.Value = Now

        ' Validate calendar
        If Me.mvarActCalendar_Code.Value <> "" Then
            ' The period lookup runs only when the calendar was found; if either step fails, a
            ' single EValidateSale error is raised.
            valid = GDI.FindCalendar(Me.mvarActCalendar_CompanyCode, Me.mvarActCalendar_Code, Me.mvarActCalendar_Type.Value, myCalendar)
            If valid Then
                valid = myCalendar.FindPeriodType(currentDate, myPeriodType)
            End If
            If Not valid Then
                GDI.Error.Init(MMessage, GDeclaration.EGDDomain.EGDDGContractCustomer, Error_.EValidateSale, GBasic.GDeclaration.EErrorLevel.ELError, "GContractCustomer", "ValidateSale")
            End If
        End If

        Return valid

    End Function
    ''' <summary>
    ''' Returns the codes of the company's invoice-type groups that are not yet linked to this
    ''' customer in ContractCustomerGroup. It returns Nothing when the query fails and an empty
    ''' array when every group is already linked. For example, with invoice groups A, B and C and a
    ''' link to B only, the result is A and C.
    ''' </summary>
    Public Function GetInvoiceGroups() As String()
        Dim query As String
        Dim queryNotIn As String
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim nbResult As Integer
        Dim listOfCode As List(Of String)

        ' This inner query lists the groups already linked to this customer and is used only as
        ' the NOT IN subquery below.
        query = "SELECT Group_Code"
        query += " FROM ContractCustomerGroup"
        query += " WHERE CompanyCode" & Me.CompanyCode.VBtoSQLEgal
        query += " AND ContractCustomer_Code" & Me.Code.VBtoSQLEgal
        ' The invoice group type code comes from GDI and filters both the links and the groups, so
        ' groups of other types are left out.
        query += " AND Group_Type" & GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal

        ' Limited to groups of the same company as the customer.
        queryNotIn = "Select Code FROM TGroup WHERE CompanyCode" & Me.CompanyCode.VBtoSQLEgal
        queryNotIn += " AND GroupType_Code" & GDI.GetGroupTypeCode(GDeclaration.EGroupTypeCode.EGTCInvoice).VBtoSQLEgal
        ' The linked-group query is embedded as a subquery, so only one statement goes to the
        ' database.
        queryNotIn += " AND Code NOT IN (" & query & ")"

        listOfCode = New List(Of String)

        ' On failure the function stops before the result set is read.
        If Not MDB.ExecuteQueryWithResult(queryNotIn, rs, nbResult) Then
            Return Nothing
        End If

        While Not rs.EOF()
            ' Each value is converted from its SQL form into a plain string before it is added.
            listOfCode.Add(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("Code").Value))
            rs.MoveNext()
        End While

        ' The result set is closed once the loop has read every row.
        rs.Close()
        Return listOfCode.ToArray
    End Function

#End Region

    ''' <summary>
    ''' Formats the customer for display according to the company's B2B customer presentation. With
    ''' Code "C01" and Name "North", ERName gives "North", ERCodeName gives "C01 North" and
    ''' ERNameCode gives "North (C01)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dataPresentation As GDataPresentation

        ' The presentation depends on CompanyCode, so the same record can display differently per
        ' company.
        dataPresentation = GDataProxy.GetDataPresentation(Me.CompanyCode.Value, GDeclaration.EDataType.EDTB2BCustomer)
        If Not dataPresentation Is Nothing Then
            Select Case dataPresentation.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return Me.mvarName.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return Me.mvarCode.Value + " " + Me.mvarName.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return Me.mvarName.Value + " (" + Me.mvarCode.Value + ")"
            End Select
        End If

        ' Without a presentation, or with any other representation, it falls back to the default
        ' ToString of the base type.
        Return MyBase.ToString
    End Function

    ''' <summary>
    ''' Sets the defaults of a new record; it is called only by the constructor.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        Me.mvarCompanyCode.Value = ""
        Me.mvarCode.Value = ""
        Me.mvarName.Value = ""
        Me.mvarAddress1.Value = ""
        Me.mvarAddress2.Value = ""
        Me.mvarAddress3.Value = ""
        Me.mvarPostCode.Value = ""
        Me.mvarTown.Value = ""
        Me.mvarCountry.Value = ""
        Me.mvarTelephonNumber.Value = ""
        Me.mvarFaxNumber.Value = ""
        Me.mvarMail.Value = ""
        Me.mvarContactName.Value = ""
        Me.mvarContactSurName.Value = ""
        Me.mvarContactJob.Value = ""
        Me.mvarExternRef.Value = ""
        Me.mvarActivityCode.Value = ""
        Me.mvarLegalStatus.Value = ""
        Me.mvarComment.Value = ""
        Me.mvarCustomerType_CompanyCode.Value = ""
        Me.mvarCustomerType.Value = ""
        Me.mvarDateOfPayment_CompanyCode.Value = ""
        Me.mvarDateOfPayment.Value = ""
        Me.mvarDateOfPaymentType_CompanyCode.Value = ""
        Me.mvarDateOfPaymentType.Value = ""
        Me.mvarBillingPeriod_CompanyCode.Value = ""
        Me.mvarBillingPeriod.Value = ""
        Me.mvarDefaultPayment_CompanyCode.Value = ""
        Me.mvarDefaultPayment.Value = ""
        Me.mvarNationality_CompanyCode.Value = ""
        Me.mvarNationality.Value = ""
        ' CashDeskPayment and TermPaymentForInternet start as True, while NumberOfVoucher,
        ' OrderEntry, InvoicingWithGroup and DeliveryNoteValid start as False.
        Me.mvarCashDeskPayment.Value = True
        Me.mvarNumberOfVoucher.Value = False
        Me.mvarOrderEntry.Value = False
        Me.mvarInvoicingWithGroup.Value = False
        Me.mvarContractType = GDeclaration.EContractCUType.ECCUTNone
        Me.mvarActCalendar_Code.Value = ""
        Me.mvarActCalendar_CompanyCode.Value = ""
        Me.mvarStatus = 0
        ' A new record starts valid, so ValidateContractCustomerSale does not reject it on this
        ' flag.
        Me.mvarValid.Value = True
        ' Both timestamps take the construction time, so a record added without changes keeps
        ' InsertDate equal to UpdateDate up to the two Now calls.
        Me.mvarInsertDate.Value = Now()
        Me.mvarUpdateDate.Value = Now()
        Me.mvarBAddress1.Value = ""
        Me.mvarBAddress2.Value = ""
        Me.mvarBAddress3.Value = ""
        Me.mvarBPostCode.Value = ""
        Me.mvarBTown.Value = ""
        Me.mvarBCountry.Value = ""
        Me.mvarBTelephonNumber.Value = ""
        Me.mvarBFaxNumber.Value = ""
        Me.mvarBMail.Value = ""
        Me.mvarBContactName.Value = ""
        ' The calendar type starts at 0, and its company code and code start empty.
        Me.mvarActCalendar_Type.Value = 0
        Me.mvarGroup_Code.Value = ""
        Me.mvarGroup_CompanyCode.Value = ""
        Me.mvarGroup_Type.Value = ""
        Me.mvarContract_Code.Value = ""
        Me.mvarContract_CompanyCode.Value = ""
        Me.mvarTaxID.Value = ""
        Me.mvarDeliveryNoteValid.Value = False
        ' Both delivery note layouts start at EDNPNone and the copy count at 0.
        mvarSmallDeliveryNote = GDeclaration.EDeliveryNoteProperties.EDNPNone
        mvarBigDeliveryNote = GDeclaration.EDeliveryNoteProperties.EDNPNone
        Me.mvarDeliveryNoteCopyQuantity = 0
        Me.mvarRideContract_Code.Value = String.Empty
        Me.mvarRideContract_CompanyCode.Value = String.Empty
        Me.mvarTermPaymentForInternet.Value = True
    End Sub

    ''' <summary>
    ''' Every new instance gets the defaults from Class_Initialize_Renamed before any property is
    ''' set.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub

End Class
