' Holds one company record as mutable wrapper fields and hands persistence, lookups and linking to
' GGlobal.MCompany and the other GGlobal services. The usual flow is to construct (every listed
' field reset), fill properties, then call AddNew, Update or Delete; each runs a validation chain
' that can rewrite Code and record an error before the data layer is touched, and GCommit decides
' whether the call opens and ends its own transaction. Init then creates a company's default
' profile, cashier, calendar, period type, price group and central cash desk inside a GSA
' transaction, after seeding shared reference data through InitFirstCompany when no company exists
' yet. Allow keeps one shared service collection that is rebuilt whenever the company code
' changes, and the link and unlink methods clear it. A shared dictionary caches companies found by
' code, and the shared label helpers fall back from the requested language to the default language
' and then to the company name.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GSafe
Imports GDevice

Public Class GCompany

    Private Const MyDomain As GDeclaration.EGDDomain = GData.GDeclaration.EGDDomain.EGDDGCompany
    ''' <summary>
    ''' Message domains passed to GGlobal.MMessage.FindMessage with the private enums near the end
    ''' of the class. Each pair of code and label domains gives the stored code and display text of
    ''' a seeded payment type, currency, tax or info list item. InitFirstCompany, Init and
    ''' ValidateTax read them, so the text stored in a new company's records depends on the message
    ''' tables.
    ''' </summary>
    Private MyDomainCurrencyLabel As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNCTCurrencyLabel
    Private MyDomainPaymentTypeCode As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNCPaymentTypeCode
    Private MyDomainPaymentTypeLabel As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNCPaymentTypeLabel
    Private MyDomainDefaultDataLabel As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNDDefaultData
    Private MyDomainInfoListItemLabel As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNDInfoListItemLabel
    Private MyDomainInfoListItemCode As GDeclaration.EGDDomain = GDeclaration.EGDDomain.ECNDInfoListItemCode

    ''' <summary>
    ''' Company key. Mandatory rewrites it to its integer string form, and every *_CompanyCode field
    ''' checked by the Validate* methods must equal it after that rewrite.
    ''' </summary>
    Private mvarCode As New GBString
    Private mvarName As New GBString
    Private mvarAddress1 As New GBString
    Private mvarAddress2 As New GBString
    Private mvarAddress3 As New GBString
    Private mvarPostCode As New GBString
    Private mvarTown As New GBString
    Private mvarCountry As New GBString
    Private mvarTelephonNumber As New GBString
    Private mvarFaxNumber As New GBString
    Private mvarMail As New GBString
    Private mvarContactName As New GBString
    Private mvarExternRef As New GBString
    Private mvarActivityCode As New GBString
    Private mvarLegalStatus As New GBString
    Private mvarCapital As New GBString
    Private mvarComment As New GBString
    ''' <summary>
    ''' Raw image bytes. The constructor sets it to Nothing, and Logo returns and stores the array
    ''' reference as it is.
    ''' </summary>
    Private mvarLogo As Byte()
    Private mvarAutorisation As Integer
    Private mvarCashDeskLimit As Short
    Private mvarActCalendar_Code As New GBString
    Private mvarActCalendar_CompanyCode As New GBString
    Private mvarActCalendar_Type As New GBEnum
    Private mvarDayCalendar_Code As New GBString
    Private mvarDayCalendar_CompanyCode As New GBString
    Private mvarDayCalendar_Type As New GBEnum
    Private mvarWeaCalendar_Code As New GBString
    Private mvarWeaCalendar_CompanyCode As New GBString
    Private mvarWeaCalendar_Type As New GBEnum
    Private mvarDuplicateSupport_Code As New GBString
    Private mvarDuplicateSupport_CompanyCode As New GBString
    Private mvarReceiptSupport_Code As New GBString
    Private mvarReceiptSupport_CompanyCode As New GBString
    Private mvarCDuplicateSupport_Code As New GBString
    Private mvarCDuplicateSupport_CompanyCode As New GBString
    Private mvarPriceGroup_Code As New GBString
    Private mvarPriceGroup_CompanyCode As New GBString
    ''' <summary>
    ''' The constructor sets it to 1, and only the Status property changes it afterwards.
    ''' </summary>
    Private mvarStatus As Byte ' local copy
    Private mvarValid As New GBBoolean
    Private mvarInsertDate As New GBDate
    Private mvarUpdateDate As New GBDate
    Private mvarTaxID As New GBString
    Private mvarWithDongle As New GBBoolean
    Private mvarCDKOrderLimit As Short
    Private mvarUseTax As New GBBoolean
    Private mvarB2BOrderBy As GDeclaration.EOrderContractCustomer
    Private mvarAutomaticMoreInfoCancel As New GBBoolean
    Private mvarSecondCurrency_CompanyCode As New GBString
    Private mvarSecondCurrency_Code As New GBString
    ''' <summary>
    ''' Supplier company codes for configuration and exploitation data. Each starts as an empty
    ''' collection and is filled only when InitCompanySuppliers runs. The SQL helpers at the end of
    ''' the class and the IsOther*Suppliers checks read them.
    ''' </summary>
    Private mvarConfigCompanys As New GCollectionGCompanyCode
    Private mvarExploitCompanys As New GCollectionGCompanyCode
    Private mvarFreeBookSaleDiscount_CompanyCode As New GBString
    Private mvarFreeBookSaleDiscount_Code As New GBString
    Private mvarFreeBookInfo1_CompanyCode As New GBString
    Private mvarFreeBookInfo1_Code As New GBString
    Private mvarFreeBookInfo2_CompanyCode As New GBString
    Private mvarFreeBookInfo2_Code As New GBString
    Private mvarTermBookInfo_CompanyCode As New GBString
    Private mvarTermBookInfo_Code As New GBString
    Private mvarExternalRef As New GBString
    Private mvarMailServerName As New GBString
    Private mvarMailServerPort As Integer
    Private mvarMailServerLogin As New GBString
    Private mvarMailServerPwd As New GBString
    Private mvarMailSSL As New GBBoolean
    Private mvarAddReportInfo_CompanyCode As New GBString
    Private mvarAddReportInfo_Code As New GBString

    ''' <summary>
    ''' Process-wide cache used only by GetCompanyByCode. It is keyed by the exact string the caller
    ''' passes, holds only companies that were found, and the shown code never removes an entry.
    ''' </summary>
    Private Shared Companies As New Dictionary(Of String, GCompany)

    ''' <summary>
    ''' Auto-properties the constructor does not reset, so they keep the Boolean and String defaults
    ''' until a caller sets them. No method in this class reads them.
    ''' </summary>
    Public Property FtpEnabled As Boolean
    Public Property FtpHost() As String
    Public Property FtpUser() As String
    Public Property FtpPassword() As String

#Region "Proprietes"


    ''' <summary>
    ''' Each getter returns the stored wrapper instance, and each setter swaps in a new one. Code
    ''' that writes .Value through a getter, as Init and the seed helpers do, changes this object's
    ''' field in place. Setting the property instead replaces the reference, and other holders of
    ''' the old wrapper no longer see updates.
    ''' </summary>
    Public Property AddReportInfo_Code() As GBString
        Get
            AddReportInfo_Code = mvarAddReportInfo_Code
        End Get
        Set(ByVal Value As GBString)
            mvarAddReportInfo_Code = Value
        End Set
    End Property

    Public Property AddReportInfo_CompanyCode() As GBString
        Get
            AddReportInfo_CompanyCode = mvarAddReportInfo_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarAddReportInfo_CompanyCode = Value
        End Set
    End Property

    Public Property MailSSL() As GBBoolean
        Get
            MailSSL = mvarMailSSL
        End Get
        Set(ByVal Value As GBBoolean)
            mvarMailSSL = Value
        End Set
    End Property

    Public Property MailServerPwd() As GBString
        Get
            MailServerPwd = mvarMailServerPwd
        End Get
        Set(ByVal Value As GBString)
            mvarMailServerPwd = Value
        End Set
    End Property

    Public Property MailServerLogin() As GBString
        Get
            MailServerLogin = mvarMailServerLogin
        End Get
        Set(ByVal Value As GBString)
            mvarMailServerLogin = Value
        End Set
    End Property

    Public Property MailServerPort() As Integer
        Get
            MailServerPort = mvarMailServerPort
        End Get
        Set(ByVal Value As Integer)
            mvarMailServerPort = Value
        End Set
    End Property

    Public Property MailServerName() As GBString
        Get
            MailServerName = mvarMailServerName
        End Get
        Set(ByVal Value As GBString)
            mvarMailServerName = Value
        End Set
    End Property

    Public Property ExternalRef() As GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Starts as EOCCCode from the constructor. Nothing else in this class reads it.
    ''' </summary>
    Public Property B2BOrderBy() As GDeclaration.EOrderContractCustomer
        Get
            B2BOrderBy = mvarB2BOrderBy
        End Get
        Set(ByVal Value As GDeclaration.EOrderContractCustomer)
            mvarB2BOrderBy = Value
        End Set
    End Property

    Public Property SecondCurrency_CompanyCode() As GBString
        Get
            SecondCurrency_CompanyCode = mvarSecondCurrency_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarSecondCurrency_CompanyCode = Value
        End Set
    End Property

    Public Property SecondCurrency_Code() As GBString
        Get
            SecondCurrency_Code = mvarSecondCurrency_Code
        End Get
        Set(ByVal Value As GBString)
            mvarSecondCurrency_Code = Value
        End Set
    End Property

    Public Property AutomaticMoreInfoCancel() As GBBoolean
        Get
            AutomaticMoreInfoCancel = mvarAutomaticMoreInfoCancel
        End Get
        Set(ByVal Value As GBBoolean)
            mvarAutomaticMoreInfoCancel = Value
        End Set
    End Property

    Public Property FreeBookSaleDiscount_CompanyCode() As GBString
        Get
            FreeBookSaleDiscount_CompanyCode = mvarFreeBookSaleDiscount_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookSaleDiscount_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookSaleDiscount_Code() As GBString
        Get
            FreeBookSaleDiscount_Code = mvarFreeBookSaleDiscount_Code
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookSaleDiscount_Code = Value
        End Set
    End Property

    Public Property FreeBookInfo1_CompanyCode() As GBString
        Get
            FreeBookInfo1_CompanyCode = mvarFreeBookInfo1_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookInfo1_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookInfo1_Code() As GBString
        Get
            FreeBookInfo1_Code = mvarFreeBookInfo1_Code
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookInfo1_Code = Value
        End Set
    End Property

    Public Property FreeBookInfo2_CompanyCode() As GBString
        Get
            FreeBookInfo2_CompanyCode = mvarFreeBookInfo2_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookInfo2_CompanyCode = Value
        End Set
    End Property

    Public Property FreeBookInfo2_Code() As GBString
        Get
            FreeBookInfo2_Code = mvarFreeBookInfo2_Code
        End Get
        Set(ByVal Value As GBString)
            mvarFreeBookInfo2_Code = Value
        End Set
    End Property

    Public Property TermBookInfo_CompanyCode() As GBString
        Get
            TermBookInfo_CompanyCode = mvarTermBookInfo_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarTermBookInfo_CompanyCode = Value
        End Set
    End Property

    Public Property TermBookInfo_Code() As GBString
        Get
            TermBookInfo_Code = mvarTermBookInfo_Code
        End Get
        Set(ByVal Value As GBString)
            mvarTermBookInfo_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' ValidateUpdate sets this to Now on the existing wrapper once every check has passed, so the
    ''' stamp is written on the next UpdateCompany. ValidateAddNew leaves it alone.
    ''' </summary>
    Public Property UpdateDate() As GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property InsertDate() As GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor sets this to True. No validation step reads it.
    ''' </summary>
    Public Property Valid() As GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' When set, this must equal Code after Mandatory normalizes Code, or ValidateWeaCalendar
    ''' rejects the update or insert. An empty value skips the check.
    ''' </summary>
    Public Property WeaCalendar_CompanyCode() As GBString
        Get
            WeaCalendar_CompanyCode = mvarWeaCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarWeaCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property WeaCalendar_Code() As GBString
        Get
            WeaCalendar_Code = mvarWeaCalendar_Code
        End Get
        Set(ByVal Value As GBString)
            mvarWeaCalendar_Code = Value
        End Set
    End Property

    Public Property WeaCalendar_Type() As GBEnum
        Get
            WeaCalendar_Type = mvarWeaCalendar_Type
        End Get
        Set(ByVal Value As GBEnum)
            mvarWeaCalendar_Type = Value
        End Set
    End Property

    Public Property DuplicateSupport_CompanyCode() As GBString
        Get
            DuplicateSupport_CompanyCode = mvarDuplicateSupport_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarDuplicateSupport_CompanyCode = Value
        End Set
    End Property

    Public Property DuplicateSupport_Code() As GBString
        Get
            DuplicateSupport_Code = mvarDuplicateSupport_Code
        End Get
        Set(ByVal Value As GBString)
            mvarDuplicateSupport_Code = Value
        End Set
    End Property

    Public Property ReceiptSupport_CompanyCode() As GBString
        Get
            ReceiptSupport_CompanyCode = mvarReceiptSupport_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarReceiptSupport_CompanyCode = Value
        End Set
    End Property

    Public Property ReceiptSupport_Code() As GBString
        Get
            ReceiptSupport_Code = mvarReceiptSupport_Code
        End Get
        Set(ByVal Value As GBString)
            mvarReceiptSupport_Code = Value
        End Set
    End Property

    Public Property CDuplicateSupport_CompanyCode() As GBString
        Get
            CDuplicateSupport_CompanyCode = mvarCDuplicateSupport_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCDuplicateSupport_CompanyCode = Value
        End Set
    End Property

    Public Property CDuplicateSupport_Code() As GBString
        Get
            CDuplicateSupport_Code = mvarCDuplicateSupport_Code
        End Get
        Set(ByVal Value As GBString)
            mvarCDuplicateSupport_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Together with PriceGroup_Code, names the company's default price group. If the company code
    ''' part is not empty, ValidatePriceGroup needs it to equal Code and needs the group to exist,
    ''' be EPGDescribed and belong to no group. Init fills both fields with the "STAND" group it
    ''' creates.
    ''' </summary>
    Public Property PriceGroup_CompanyCode() As GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property PriceGroup_Code() As GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    Public Property DayCalendar_CompanyCode() As GBString
        Get
            DayCalendar_CompanyCode = mvarDayCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarDayCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property DayCalendar_Code() As GBString
        Get
            DayCalendar_Code = mvarDayCalendar_Code
        End Get
        Set(ByVal Value As GBString)
            mvarDayCalendar_Code = Value
        End Set
    End Property

    Public Property DayCalendar_Type() As GBEnum
        Get
            DayCalendar_Type = mvarDayCalendar_Type
        End Get
        Set(ByVal Value As GBEnum)
            mvarDayCalendar_Type = Value
        End Set
    End Property

    Public Property ActCalendar_CompanyCode() As GBString
        Get
            ActCalendar_CompanyCode = mvarActCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarActCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property ActCalendar_Code() As GBString
        Get
            ActCalendar_Code = mvarActCalendar_Code
        End Get
        Set(ByVal Value As GBString)
            mvarActCalendar_Code = Value
        End Set
    End Property

    Public Property ActCalendar_Type() As GBEnum
        Get
            ActCalendar_Type = mvarActCalendar_Type
        End Get
        Set(ByVal Value As GBEnum)
            mvarActCalendar_Type = Value
        End Set
    End Property

    ''' <summary>
    ''' Init raises a value of 0 to 1 before it creates the first central cash desk when WithDongle
    ''' is False.
    ''' </summary>
    Public Property CashDeskLimit() As Short
        Get
            CashDeskLimit = mvarCashDeskLimit
        End Get
        Set(ByVal Value As Short)
            mvarCashDeskLimit = Value
        End Set
    End Property

    Public Property CDKOrderLimit() As Short
        Get
            CDKOrderLimit = mvarCDKOrderLimit
        End Get
        Set(ByVal Value As Short)
            mvarCDKOrderLimit = Value
        End Set
    End Property

    ''' <summary>
    ''' The constructor defaults this to True. When it is False, ValidateUpdate also calls
    ''' ValidateTax, which can create the exempt tax.
    ''' </summary>
    Public Property UseTax() As GBBoolean
        Get
            UseTax = mvarUseTax
        End Get
        Set(ByVal Value As GBBoolean)
            mvarUseTax = Value
        End Set
    End Property

    Public Property Autorisation() As Integer
        Get
            Autorisation = mvarAutorisation
        End Get
        Set(ByVal Value As Integer)
            mvarAutorisation = Value
        End Set
    End Property

    Public Property Comment() As GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Logo() As Byte()
        Get
            Logo = mvarLogo
        End Get
        Set(ByVal Value As Byte())
            mvarLogo = Value
        End Set
    End Property

    Public Property Capital() As GBString
        Get
            Capital = mvarCapital
        End Get
        Set(ByVal Value As GBString)
            mvarCapital = Value
        End Set
    End Property

    Public Property LegalStatus() As GBString
        Get
            LegalStatus = mvarLegalStatus
        End Get
        Set(ByVal Value As GBString)
            mvarLegalStatus = Value
        End Set
    End Property

    Public Property ActivityCode() As GBString
        Get
            ActivityCode = mvarActivityCode
        End Get
        Set(ByVal Value As GBString)
            mvarActivityCode = Value
        End Set
    End Property

    Public Property TaxID() As GBString
        Get
            TaxID = mvarTaxID
        End Get
        Set(ByVal Value As GBString)
            mvarTaxID = Value
        End Set
    End Property

    Public Property ExternRef() As GBString
        Get
            ExternRef = mvarExternRef
        End Get
        Set(ByVal Value As GBString)
            mvarExternRef = Value
        End Set
    End Property

    Public Property ContactName() As GBString
        Get
            ContactName = mvarContactName
        End Get
        Set(ByVal Value As GBString)
            mvarContactName = Value
        End Set
    End Property

    Public Property Mail() As GBString
        Get
            Mail = mvarMail
        End Get
        Set(ByVal Value As GBString)
            mvarMail = Value
        End Set
    End Property

    Public Property FaxNumber() As GBString
        Get
            FaxNumber = mvarFaxNumber
        End Get
        Set(ByVal Value As GBString)
            mvarFaxNumber = Value
        End Set
    End Property

    Public Property TelephonNumber() As GBString
        Get
            TelephonNumber = mvarTelephonNumber
        End Get
        Set(ByVal Value As GBString)
            mvarTelephonNumber = Value
        End Set
    End Property

    Public Property Country() As GBString
        Get
            Country = mvarCountry
        End Get
        Set(ByVal Value As GBString)
            mvarCountry = Value
        End Set
    End Property

    Public Property Town() As GBString
        Get
            Town = mvarTown
        End Get
        Set(ByVal Value As GBString)
            mvarTown = Value
        End Set
    End Property

    Public Property PostCode() As GBString
        Get
            PostCode = mvarPostCode
        End Get
        Set(ByVal Value As GBString)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Address3() As GBString
        Get
            Address3 = mvarAddress3
        End Get
        Set(ByVal Value As GBString)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property Address2() As GBString
        Get
            Address2 = mvarAddress2
        End Get
        Set(ByVal Value As GBString)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address1() As GBString
        Get
            Address1 = mvarAddress1
        End Get
        Set(ByVal Value As GBString)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Name() As GBString
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As GBString)
            mvarName = Value
        End Set
    End Property

    ''' <summary>
    ''' Mandatory may rewrite this wrapper's Value, for example "007" becomes "7". A caller that
    ''' holds the same GBString sees the new value.
    ''' </summary>
    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property WithDongle() As GBBoolean
        Get
            WithDongle = mvarWithDongle
        End Get
        Set(ByVal Value As GBBoolean)
            mvarWithDongle = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter is also reached when InitCompanySuppliers passes this property ByRef, because VB
    ''' writes a ByRef property argument back through its setter after the call.
    ''' </summary>
    Public Property ConfigCompanys() As GCollectionGCompanyCode
        Get
            ConfigCompanys = mvarConfigCompanys
        End Get
        Set(ByVal Value As GCollectionGCompanyCode)
            mvarConfigCompanys = Value
        End Set
    End Property

    Public Property ExploitCompanys() As GCollectionGCompanyCode
        Get
            ExploitCompanys = mvarExploitCompanys
        End Get
        Set(ByVal Value As GCollectionGCompanyCode)
            mvarExploitCompanys = Value
        End Set
    End Property

    ''' <summary>
    ''' Builds the picker list straight from the Company table, ordered by code, with Code as key
    ''' and Name as text. The trailing 5 is forwarded unchanged to GItemList.MakeListCodeOnly.
    ''' </summary>
    Public Shared Function MakeItemList() As GBasic.GItemList
        Return GItemList.MakeListCodeOnly(GGlobal.MDB, "Select Code, Name FROM Company ORDER BY Code", "Code", "Name", 5)
    End Function

    ''' <summary>
    ''' Walks the data layer's cursor with FindFirst and FindNext. A fresh GCompany is allocated
    ''' after each hit because the list keeps references, and reusing one instance would leave every
    ''' entry showing the last row. The instance allocated after the final failed FindNext is
    ''' discarded. An empty table gives an empty array.
    ''' </summary>
    Public Shared Function GetAllCompanies() As GCompany()
        Dim lAllCompanies As New List(Of GCompany)
        Dim lCompany As New GCompany
        Dim lfound As Boolean
        lfound = GGlobal.MCompany.FindFirst(lCompany)
        While lfound
            lAllCompanies.Add(lCompany)
            lCompany = New GCompany
            lfound = GGlobal.MCompany.FindNext(lCompany)
        End While
        Return lAllCompanies.ToArray()
    End Function

    ''' <summary>
    ''' Returns the cached instance when the code is present, so every caller shares and can change
    ''' the same object. A miss queries MCompany.FindCompany and caches only a found company. An
    ''' unknown code returns Nothing and is queried again on each call, and a Nothing code makes
    ''' Dictionary.TryGetValue throw ArgumentNullException. Keys are raw strings, so "7" and "007"
    ''' are cached separately.
    ''' </summary>
    Public Shared Function GetCompanyByCode(Code As String) As GCompany
        Dim lCompany As GCompany = Nothing
        If Companies.TryGetValue(Code, lCompany) Then
            Return lCompany
        End If
        lCompany = New GCompany()
        If GGlobal.MCompany.FindCompany(New GBString(Code), lCompany) Then
            Companies.Add(Code, lCompany)
            Return lCompany
        Else
            Return Nothing
        End If
    End Function

    ''' <summary>
    ''' Left-aligns the code in a 4-character column without truncating it. Code "7" with Name
    ''' "Main" gives "7   Main", and Code "12345" gives "12345Main".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Code.Value.PadRight(4) + Name.Value
    End Function
#End Region

#Region "Autorisations"

    ' Collection de services pusrs stockées dans la company
    Private Shared mvarCServices As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' Code of the company whose services are loaded in the shared mvarCServices. Allow compares it
    ''' with the current company's Code to decide whether to rebuild.
    ''' </summary>
    Private Shared LastCompanyAllow As String

    ''' <summary>
    ''' Clears the shared collection so the next Allow call rebuilds it. Because the field is
    ''' Shared, this drops the cached services for every GCompany instance, not only for this one.
    ''' </summary>
    Private Sub ResetCServices()
        'Initialiser au moment du chargement de la collection tout juste apres
        'Réinitialisé par toute supression ou ajout de service dans la collection...
        mvarCServices = Nothing
    End Sub

    ''' <summary>
    ''' Returns Nothing when the key is empty, no collection is loaded or the key is absent, so a
    ''' caller cannot tell these three cases apart. Keys in Microsoft.VisualBasic.Collection are
    ''' matched without regard to case.
    ''' </summary>
    Private Function FindServiceCollection(ByVal key As String) As GService
        If (Not String.IsNullOrEmpty(key)) AndAlso (mvarCServices IsNot Nothing) AndAlso (mvarCServices.Contains(key)) Then
            Return DirectCast(mvarCServices.Item(key), GService)
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Instance property over the Shared collection. Reading it from any company returns whatever
    ''' the most recent BuildCollection or setter left there.
    ''' </summary>
    Public Property CServices() As Microsoft.VisualBasic.Collection
        Get
            CServices = mvarCServices
        End Get
        Set(ByVal Value As Microsoft.VisualBasic.Collection)
            mvarCServices = Value
        End Set
    End Property

#End Region

#Region "Relation"



    ''' <summary>
    ''' Forwards to the data layer, which returns the whole matching set because several companies
    ''' can share one external reference.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBString) As GGenericCollection(Of GCompany)
        Return GGlobal.MCompany.FindCompanyByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Starts a cursor over this company's cashiers. FindNextCashier continues it with the same
    ''' Cashier object, and both return False when no row is left.
    ''' </summary>
    Public Function FindFirstCashier(ByRef Cashier As GCashier) As Boolean
        FindFirstCashier = GGlobal.MCompany.FindFirstCashier(Me, Cashier)
    End Function

    Public Function FindNextCashier(ByRef Cashier As GCashier) As Boolean
        FindNextCashier = GGlobal.MCompany.FindNextCashier(Me, Cashier)
    End Function

    ''' <summary>
    ''' Same first/next cursor pattern as the cashier methods, applied to cash desk models.
    ''' </summary>
    Public Function FindFirstCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        FindFirstCashDeskModel = GGlobal.MCompany.FindFirstCashDeskModel(Me, CashDeskModel)
    End Function

    Public Function FindNextCashDeskModel(ByRef CashDeskModel As GCashDeskModel) As Boolean
        FindNextCashDeskModel = GGlobal.MCompany.FindNextCashDeskModel(Me, CashDeskModel)
    End Function

    ''' <summary>
    ''' Installs a new empty shared collection before calling MCompany.BuildCollection with this
    ''' instance, so services loaded for a previous company do not remain. Init reads CServices
    ''' right after this call to authorize its profile.
    ''' </summary>
    Public Function BuildCollection() As Boolean
        mvarCServices = New Microsoft.VisualBasic.Collection
        BuildCollection = GGlobal.MCompany.BuildCollection(Me)
    End Function

    ''' <summary>
    ''' Loads this company's services when none are loaded or another company's services are loaded,
    ''' then looks up ServiceCode. For example, checks for company "1" build once and are then
    ''' served from the collection, and a check for company "2" in between forces a rebuild for "2"
    ''' and later another for "1". The final result comes only from the lookup.
    ''' </summary>
    Public Function Allow(ByRef ServiceCode As String) As Boolean
        Dim lService As GService

        If mvarCServices Is Nothing Or Code.Value <> LastCompanyAllow Then
            LastCompanyAllow = Code.Value
            mvarCServices = Nothing
            Allow = BuildCollection()
        End If
        lService = FindServiceCollection(ServiceCode)
        If Not lService Is Nothing Then
            Allow = True
        Else
            Allow = False
            ' A missing service records EAllow in the shared GDI error object and returns False,
            ' so the caller reads the details from there rather than from an exception.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EAllow, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Allow", "", "", 0, "")
        End If
    End Function

#End Region

#Region "Database Access"

    ''' <summary>
    ''' Runs these steps in order, each only if every earlier one returned True: validation, an
    ''' optional transaction, the company row, all authorizations, a self-link and a reserved price
    ''' group. Failed validation returns before any transaction is opened. With GCommit False the
    ''' caller must already own the transaction, and each step writes with commit False.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim lPriceGroup As New GPriceGroup
        Dim lCompanyLink As GCompanyLink
        ' Validation des données
        AddNew = ValidateAddNew()
        If AddNew Then
            If GCommit Then
                AddNew = GGlobal.MDB.BeginTransaction()
            End If

            'Ajout de la compagnie
            If AddNew Then
                AddNew = GGlobal.MCompany.AddNewCompany(Me, False)
            End If

            'Ajout toutes les autorisations 
            If AddNew Then
                AddNew = AddAllAutorisations(False)
            End If

            If AddNew Then
                ' Ajout du lien avec la compagnie technique
                lCompanyLink = New GCompanyLink
                lCompanyLink.CompanyCode.Value = Me.Code.Value
                lCompanyLink.SupplierCompany_Code.Value = Me.Code.Value
                lCompanyLink.UseConfigData.Value = True
                lCompanyLink.UseExploitationData.Value = True
                AddNew = lCompanyLink.AddNew(False)
            End If

            '
            ' Ajout de la gamme de prix
            '
            lPriceGroup.CompanyCode.Value = mvarCode.Value
            ' The reserved price group takes its code and label from
            ' GGlobal.GDI.ReservedPriceGroup and its type EPGTNone. The fields are filled even
            ' after an earlier failure, but the insert runs only while AddNew is still True.
            lPriceGroup.Code.Value = GGlobal.GDI.ReservedPriceGroup.Value
            lPriceGroup.Label.Value = GGlobal.GDI.ReservedPriceGroup.Value
            lPriceGroup.PGType = GDeclaration.EPriceGroupType.EPGTNone
            If AddNew Then AddNew = lPriceGroup.AddNew(False)

            ' The combined outcome goes to EndTransaction, so the company, authorizations, link
            ' and price group are finished together as one unit.
            If GCommit Then
                GGlobal.MDB.EndTransaction(AddNew)
            End If
        End If
    End Function

    ''' <summary>
    ''' Works on the CompanyCode passed in, not on this instance's Code, and forwards the commit
    ''' choice to the data layer.
    ''' </summary>
    Public Function DeleteAll(ByRef CompanyCode As GBString, ByRef GCommit As Boolean) As Boolean
        DeleteAll = GGlobal.MCompany.DeleteAll(CompanyCode, GCommit)
    End Function
    Public Function DeleteAllCommon(ByRef GCommit As Boolean) As Boolean
        DeleteAllCommon = GGlobal.MCompany.DeleteAllCommon(GCommit)
    End Function

    ''' <summary>
    ''' MCompany.ValidateDeleteCompany decides whether deletion may proceed. A False result skips
    ''' the delete and is returned unchanged.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete Then
            'Tant qu'il y a des comptes vendeu et directeur, on les supprime 
            'Puis suppression de la compagnie
            Delete = GGlobal.MCompany.DeleteCompany(Me, GCommit)
        End If
    End Function

    ''' <summary>
    ''' ValidateUpdate can change this object before the write: it can normalize Code, create the
    ''' exempt tax and stamp UpdateDate. UpdateCompany therefore stores those new values.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = GGlobal.MCompany.UpdateCompany(Me, GCommit)
        End If
    End Function
#End Region

#Region "User Access"
    ''' <summary>
    ''' The account must already carry this company's code. A mismatch records EAddNewAccount with
    ''' the account's company code and returns False without calling the data layer.
    ''' </summary>
    Public Function AddNewAccount(ByRef Account As GAccount, ByRef GCommit As Boolean) As Boolean
        AddNewAccount = True
        If Code.Value <> Account.CompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EAddNewAccount, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "AddNewAccount", Account.CompanyCode.Value, "", 0, "")
            AddNewAccount = False
        Else
            AddNewAccount = GGlobal.MCompany.AddNewAccount(Me, Account, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Same ownership rule as AddNewAccount. A mismatch records EDeleteAccount and nothing is
    ''' deleted.
    ''' </summary>
    Public Function DeleteAccount(ByRef Account As GAccount, ByRef GCommit As Boolean) As Boolean
        DeleteAccount = True
        If Code.Value <> Account.CompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EDeleteAccount, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "DeleteAccount", Account.CompanyCode.Value, "", 0, "")
            DeleteAccount = False
        Else
            DeleteAccount = GGlobal.MCompany.DeleteAccount(Me, Account, GCommit)
        End If
    End Function

#End Region

#Region "Printing Format Access"

    ''' <summary>
    ''' The validation step returns True unconditionally, so the outcome comes from
    ''' MCompany.LinkReceiptPrintingFormat.
    ''' </summary>
    Public Function LinkReceiptPrintingFormat(ByRef PrintingFormat As GPrintingFormat, ByRef GCommit As Boolean) As Boolean
        LinkReceiptPrintingFormat = ValidateLinkPrintingFormat(PrintingFormat)
        If LinkReceiptPrintingFormat Then
            LinkReceiptPrintingFormat = GGlobal.MCompany.LinkReceiptPrintingFormat(Me, PrintingFormat, GCommit)
        End If
    End Function

    ''' <summary>
    ''' Same as the receipt link, except that FormatType selects which duplicate slot the printing
    ''' format is attached to.
    ''' </summary>
    Public Function LinkDuplicatePrintingFormat(ByRef PrintingFormat As GPrintingFormat, ByRef FormatType As GDeclaration.EPFType, ByRef GCommit As Boolean) As Boolean
        LinkDuplicatePrintingFormat = ValidateLinkPrintingFormat(PrintingFormat)
        If LinkDuplicatePrintingFormat Then
            LinkDuplicatePrintingFormat = GGlobal.MCompany.LinkDuplicatePrintingFormat(Me, PrintingFormat, FormatType, GCommit)
        End If
    End Function

    Public Function DeleteAllLinkReceiptPrintingFormat(ByRef GCommit As Boolean) As Boolean
        DeleteAllLinkReceiptPrintingFormat = GGlobal.MCompany.DeleteAllLinkReceiptPrintingFormat(Me, GCommit)
    End Function

    Public Function DeleteAllLinkDuplicatePrintingFormat(ByRef FormatType As GDeclaration.EPFType, ByRef GCommit As Boolean) As Boolean
        DeleteAllLinkDuplicatePrintingFormat = GGlobal.MCompany.DeleteAllLinkDuplicatePrintingFormat(Me, FormatType, GCommit)
    End Function

    ''' <summary>
    ''' Looks up by this company's Code wrapper, printer type and format type. A hit fills
    ''' PrintingFormat and returns True.
    ''' </summary>
    Public Function FindDuplicatePrintingFormat(ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        FindDuplicatePrintingFormat = GGlobal.MCompany.FindDuplicatePrintingFormat(mvarCode, PrinterTypeCode, FormatType, PrintingFormat)
    End Function

    Public Function FindReceiptPrintingFormat(ByRef PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        FindReceiptPrintingFormat = GGlobal.MCompany.FindReceiptPrintingFormat(mvarCode, PrinterTypeCode, PrintingFormat)
    End Function


#End Region

#Region " Access onLinkAutorisation "

    ''' <summary>
    ''' Clears the shared service collection before the link changes, so a later Allow reloads the
    ''' services instead of using a stale cached set.
    ''' </summary>
    Public Function LinkAutorisation(ByRef Service As GService, ByRef GCommit As Boolean) As Boolean
        'ENCAPSULATION 
        ResetCServices()
        Return GGlobal.MCompany.LinkAutorisation(Me, Service, GCommit)
    End Function

    ''' <summary>
    ''' Same reset as LinkAutorisation, so a service removed here no longer passes Allow once the
    ''' collection is rebuilt.
    ''' </summary>
    Public Function UnlinkAutorisation(ByRef Service As GService, ByRef GCommit As Boolean) As Boolean
        'ENCAPSULATION 
        ResetCServices()
        Return GGlobal.MCompany.UnlinkAutorisation(Me, Service, GCommit)
    End Function

    ''' <summary>
    ''' Called only from AddNew, with commit False, so the authorizations share AddNew's
    ''' transaction.
    ''' </summary>
    Private Function AddAllAutorisations(ByRef GCommit As Boolean) As Boolean
        'ENCAPSULATION 
        ResetCServices()
        Return GGlobal.MCompany.AddAllAutorisations(Me, GCommit)
    End Function

    ''' <summary>
    ''' Clears the shared collection before the bulk delete, so a later Allow sees the reduced set.
    ''' </summary>
    Public Function DeleteAllAutorisations(ByRef GCommit As Boolean) As Boolean
        'ENCAPSULATION 
        ResetCServices()
        Return GGlobal.MCompany.DeleteAllAutorisations(Me, GCommit)
    End Function

#End Region

#Region "Validation de l'objet"

    ''' <summary>
    ''' Member values 0 to 13 are the error numbers passed to Error.Init. Inserting or reordering
    ''' members renumbers every later error.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCode      '0
        EMandatoryName      '1
        EAddNewAccount      '2
        EDeleteAccount      '3
        EValidateWeaCalendar    '4
        EValidateActCalendar    '5
        EValidateDayCalendar    '6
        EValidateDuplicateSupport    '7
        EValidateReceiptSupport    '8
        EValidatePriceGroup     '9
        EValidatePriceGroupDesc '10
        EValidatePriceGroupgroup '11
        EValidatePrintingFormat '12
        EAllow                  '13
    End Enum

    ''' <summary>
    ''' Checks the key fields in order. Empty Code fails before any conversion. A numeric Code is
    ''' normalized in place. Name is checked only if Code passed, so at most one error is recorded
    ''' per call.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Mandatory = True
        If mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
            Mandatory = False
        Else
            ' Rewrites Code in place to its integer form before any other check, so "007" is
            ' stored and compared as "7". A code that is not a number, or that exceeds
            ' Int32, records the code error and returns False. A fractional string is rounded,
            ' for example "2.5" becomes "2".
            Try
                mvarCode.Value = CStr(CInt(mvarCode.Value))
            Catch ex As Exception When TypeOf ex Is InvalidCastException OrElse TypeOf ex Is OverflowException
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
                Mandatory = False
            End Try
        End If
        If Mandatory Then
            If mvarName.Value = "" Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "Mandatory", "", "", 0, "")
                Mandatory = False
            End If
        End If
    End Function

    Private Function ValidateLinkPrintingFormat(ByRef PrintingFormat As GPrintingFormat) As Boolean
        ValidateLinkPrintingFormat = True

    End Function

    ''' <summary>
    ''' A blank company code means no weather calendar is attached and passes. Otherwise it must
    ''' equal the normalized Code, so Code "007" becomes "7" and a stored "007" here fails.
    ''' </summary>
    Private Function ValidateWeaCalendar() As Boolean
        ValidateWeaCalendar = True
        If mvarWeaCalendar_CompanyCode.Value <> "" Then
            If mvarCode.Value <> mvarWeaCalendar_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidateWeaCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateWeaCalendar", "", "", 0, "")
                ValidateWeaCalendar = False
            End If
        End If
    End Function

    Private Function ValidateDuplicateSupport() As Boolean
        ValidateDuplicateSupport = True
    End Function

    Private Function ValidateReceiptSupport() As Boolean
        ValidateReceiptSupport = True
    End Function

    ''' <summary>
    ''' Runs only when a price group company is set. The company must match Code, FindPriceGroup
    ''' must find the group under this company, the group must be EPGDescribed and its Group_Code
    ''' must be empty. The first failing rule ends the check, and a failed lookup returns False
    ''' without recording an error here.
    ''' </summary>
    Private Function ValidatePriceGroup() As Boolean
        Dim lPriceGroup As New GPriceGroup
        ValidatePriceGroup = True
        If mvarPriceGroup_CompanyCode.Value <> "" Then
            If mvarCode.Value <> mvarPriceGroup_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidatePriceGroup, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                ValidatePriceGroup = False
            End If
            If ValidatePriceGroup Then
                ValidatePriceGroup = GGlobal.GDI.FindPriceGroup(Me.Code, mvarPriceGroup_Code, lPriceGroup)
                If ValidatePriceGroup Then
                    If lPriceGroup.PGType <> GDeclaration.EPriceGroupType.EPGDescribed Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidatePriceGroupDesc, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                        ValidatePriceGroup = False
                    ElseIf lPriceGroup.Group_Code.Value <> "" Then
                        GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidatePriceGroupgroup, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidatePriceGroup", "", "", 0, "")
                        ValidatePriceGroup = False
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rule as ValidateWeaCalendar, applied to the activity calendar's company code.
    ''' </summary>
    Private Function ValidateActCalendar() As Boolean
        ValidateActCalendar = True
        If mvarActCalendar_CompanyCode.Value <> "" Then
            If mvarCode.Value <> mvarActCalendar_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidateActCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateActCalendar", "", "", 0, "")
                ValidateActCalendar = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Same rule as ValidateWeaCalendar, applied to the day calendar's company code.
    ''' </summary>
    Private Function ValidateDayCalendar() As Boolean
        ValidateDayCalendar = True
        If mvarDayCalendar_CompanyCode.Value <> "" Then
            If mvarCode.Value <> mvarDayCalendar_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 13, Error_Renamed.EValidateDayCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCompany", "ValidateDayCalendar", "", "", 0, "")
                ValidateDayCalendar = False
            End If
        End If
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = GGlobal.MCompany.ValidateDeleteCompany(Me)

    End Function

    ''' <summary>
    ''' Looks up the tax coded "EXO" for this company. If it is missing, creates one from the
    ''' default-data messages with rate 0 starting today, then searches for "EXO" again. The result
    ''' is True only when the created tax's code matches that literal.
    ''' </summary>
    Friend Function ValidateTax() As Boolean

        Dim lTax As New GTax()

        ValidateTax = GGlobal.GDI.FindTax(mvarCode, New GBString("EXO"), lTax)
        If Not ValidateTax Then
            AddNewTaxAndTaxPeriod(mvarCode.Value, GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeEXO), GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelEXO), System.DateTime.Today(), 0)
            ValidateTax = GGlobal.GDI.FindTax(mvarCode, New GBString("EXO"), lTax)
        End If

    End Function

    ''' <summary>
    ''' The same chain as ValidateAddNew plus two steps: the exempt-tax check when UseTax is False
    ''' and the UpdateDate stamp. Each step runs only after the previous one passed, so the first
    ''' failure stops the chain and is the only error recorded.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
        If ValidateUpdate Then ValidateUpdate = ValidateActCalendar()
        If ValidateUpdate Then ValidateUpdate = ValidateDayCalendar()
        If ValidateUpdate Then ValidateUpdate = ValidateWeaCalendar()
        If ValidateUpdate Then ValidateUpdate = ValidateDuplicateSupport()
        If ValidateUpdate Then ValidateUpdate = ValidateReceiptSupport()
        If ValidateUpdate Then ValidateUpdate = ValidatePriceGroup()
        If ValidateUpdate Then
            If mvarUseTax.Value = False Then
                ValidateUpdate = ValidateTax()
            End If
        End If
        If ValidateUpdate Then
            UpdateDate.Value = Now
        End If
    End Function

    ''' <summary>
    ''' Same checks as ValidateUpdate, without the tax step and without stamping UpdateDate.
    ''' InsertDate therefore keeps the value set by the constructor.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
        If ValidateAddNew Then ValidateAddNew = ValidateActCalendar()
        If ValidateAddNew Then ValidateAddNew = ValidateDayCalendar()
        If ValidateAddNew Then ValidateAddNew = ValidateWeaCalendar()
        If ValidateAddNew Then ValidateAddNew = ValidateDuplicateSupport()
        If ValidateAddNew Then ValidateAddNew = ValidateReceiptSupport()
        If ValidateAddNew Then ValidateAddNew = ValidatePriceGroup()
    End Function

#End Region

#Region "Init Company"

    ''' <summary>
    ''' Payment types inserted by AddNewPaymentType, in insertion order. AddNewDataPresentation
    ''' passes them to UpdatePaymentTypeSortOrder for the payment presentation, so within
    ''' InitFirstCompany the payment types must be added before the presentations.
    ''' </summary>
    Private _paymentTypesOrder As New List(Of GPaymentType)()
    '
    ' Initialisation d'une compagnie additionnelle 
    '
    Public Function Init(ByRef GCommit As Boolean) As Boolean
        ' Init needs Code to be set. When no company exists yet, it first seeds shared data
        ' outside the GSA transaction. It then creates, each step only if the previous one
        ' succeeded: profile "AA", the service collection, full authorization for that profile,
        ' cashier "AA", calendar "STAND", its period type and price group "STAND". It saves the
        ' company with that price group, imports action pads, and may add a central cash desk.
        Dim lCashier As New GCashier
        Dim lCashDesk As GCashDesk
        Dim lfound As Boolean
        Dim lProfile As New GProfile
        Dim lCalendar As New GCalendar
        Dim lPeriodType As New GPeriodType                  'Pour l'init par défaut d'une compagnie
        Dim lPriceGroup As New GPriceGroup                  'Pour l'init par défaut d'une compagnie, gammes de prix générale.
        ' The same company-count test guards the cash desk creation further down.
        If (GGlobal.GDI.NumberOfCompany = 0) Then
            InitFirstCompany()
        End If


        ' Initialisation de profiles
        GSafeGSGlobal_definst.GSA.BeginTransaction()

        ' The profile code and label are both the literal "AA". The cashier below refers to this
        ' profile through its company code and code.
        lProfile.CompanyCode.Value = mvarCode.Value
        lProfile.Code.Value = "AA"
        lProfile.Label.Value = "AA"
        Init = lProfile.AddNew(GCommit)

        ' Chargement de collection de services
        If Init Then
            ' Replaces the shared service collection with this company's services. The next line
            ' gives every one of them to the new profile.
            Init = BuildCollection()
        End If

        ' Autorisation de toutes les tâches
        If Init Then
            Init = lProfile.AddAllAutorisations(CServices, False)
        End If

        ' Initialisation de cashier
        If Init Then
            lCashier.CompanyCode.Value = mvarCode.Value
            lCashier.Code.Value = "AA"
            lCashier.Name.Value = "AA"
            ' Copies the keys from the profile object rather than from mvarCode, so the cashier
            ' matches the profile exactly as it was saved.
            lCashier.Profile_CompanyCode.Value = lProfile.CompanyCode.Value
            lCashier.Profile_Code.Value = lProfile.Code.Value

            Init = lCashier.AddNew(GCommit)
        End If
        ' Initialisation de GCalendar

        If Init Then
            ' Calendar "STAND" of price type. Its period type code comes from the same message as
            ' the period type created next, which keeps the two linked.
            lCalendar.CompanyCode.Value = mvarCode.Value
            lCalendar.Code.Value = "STAND"
            lCalendar.Label.Value = GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLCalendarLabel)
            lCalendar.CType = GDeclaration.ECalendarType.ECATPrice
            lCalendar.PeriodType_Code.Value = GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeCode)
            lCalendar.InsertDate.Value = Now
            lCalendar.UpdateDate.Value = Now
            Init = lCalendar.AddNew(GCommit)
        End If

        ' Initialisation de GPeriodTypes
        If Init Then
            lPeriodType.CompanyCode.Value = mvarCode.Value
            ' Calendar_Code and Calendar_Type must match the calendar created just above, or the
            ' period type would point to a calendar that does not exist.
            lPeriodType.Calendar_Code.Value = "STAND"
            lPeriodType.Calendar_Type = GDeclaration.ECalendarType.ECATPrice
            lPeriodType.Code.Value = GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeCode)
            lPeriodType.Label.Value = GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPeriodTypeLabel)
            Init = lPeriodType.AddNew(GCommit)
        End If

        '
        ' Ajout de la gamme de prix
        '
        If Init Then
            lPriceGroup.CompanyCode.Value = mvarCode.Value
            lPriceGroup.Code.Value = "STAND"
            ' EPGDescribed with an empty Group_Code is exactly what ValidatePriceGroup accepts.
            ' The Update call below makes this group the company default and passes that check.
            lPriceGroup.PGType = GDeclaration.EPriceGroupType.EPGDescribed
            lPriceGroup.Label.Value = GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLPriceGroupLabel)
            lPriceGroup.Exclusive.Value = True
            lPriceGroup.InsertDate.Value = Now
            lPriceGroup.UpdateDate.Value = Now
            lPriceGroup.Group_CompanyCode.Value = ""
            lPriceGroup.Group_Type.Value = ""
            lPriceGroup.Group_Code.Value = ""
            lPriceGroup.BPriceGroup_CompanyCode.Value = ""
            lPriceGroup.BPriceGroup_Code.Value = ""
            lPriceGroup.Calendar_CompanyCode.Value = mvarCode.Value
            lPriceGroup.Calendar_Code.Value = "STAND"
            lPriceGroup.Calendar_Type = GDeclaration.ECalendarType.ECATPrice
            Init = lPriceGroup.AddNew(GCommit)
        End If

        If Init Then
            ' Stores the new group as the company default in memory. Update writes it, and it also
            ' runs the full ValidateUpdate chain, including Mandatory, on this object.
            mvarPriceGroup_CompanyCode.Value = lPriceGroup.CompanyCode.Value
            mvarPriceGroup_Code.Value = lPriceGroup.Code.Value
            If Init Then
                Init = Update(GCommit)
            End If
        End If

        If Init Then
            ' Copies the model action pads to this company. Its result decides whether the cash
            ' desk step runs and what goes to EndTransaction.
            Init = GGlobal.MActionPad.ImportFromModelForCompany(mvarCode)
        End If

        'test si init caisse si besoin
        If Init And (GGlobal.GDI.NumberOfCompany = 0) Then
            lCashDesk = New GCashDesk
            lfound = GGlobal.GDI.FindFirstCashDesk(mvarCode, lCashDesk)
            If Not lfound Then
                lCashDesk = New GCashDesk
                ' A central desk with code "00" and type "0-CEN" is created only when the company
                ' has no cash desk yet.
                lCashDesk.CashDeskType_Code.Value = "0-CEN"
                lCashDesk.Code.Value = "00"
                lCashDesk.CompanyCode.Value = mvarCode.Value
                lCashDesk.Label.Value = "Central"
                GBasicGBGlobal_definst.GB.LockKey(lCashDesk.lockKey)

                ' With a zero limit and no dongle, the limit is raised to 1 and saved without
                ' commit so that the first desk fits. This Update's result does not feed into
                ' Init.
                If Me.CashDeskLimit = 0 AndAlso Not Me.WithDongle.Value Then
                    Me.CashDeskLimit = 1
                    Me.Update(GCommit:=False)
                End If

                lCashDesk.Sale.Value = True
                Init = lCashDesk.AddNew(GCommit)
            End If
        End If

        ' Init's final result decides how the GSA transaction opened after the optional seeding
        ' ends.
        GSafeGSGlobal_definst.GSA.EndTransaction(Init)
    End Function

    Private Sub InitFirstCompany()
        'Ajout des moyens de paiement
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCESP), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLEspece), True, "", "", False, 101, 1, True)
        ' Arguments after the label are, in order: principal currency, default currency company
        ' and code (both empty here), select currency, tape number, display order and cash flag.
        ' Display orders run 1 to 7 in call order, matching the order recorded in
        ' _paymentTypesOrder.
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCB), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCarteBleue), True, "", "", False, 98, 2, False)
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCHQ), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCheque), True, "", "", False, 99, 3, False)
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTERM), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLTerme), True, "", "", False, 116, 4, False)
        ' The currency payment type has PrincipalCurrency False and SelectCurrency True, the only
        ' call here with that combination. Like the first call, it is flagged as cash.
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCDEV), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLDevise), False, "", "", True, 100, 5, True)
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTRAV), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLTraveller), True, "", "", False, 118, 6, False)
        AddNewPaymentType(Code.Value, GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCCCP), GGlobal.MMessage.FindMessage(MyDomainPaymentTypeLabel, EPaymentTypeLabel.EPTLCcp), True, "", "", False, 112, 7, False)


        'Définition des devises
        AddNewTCurrency(Code.Value, "978", "€", GGlobal.MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLEURO), "###,###,##0.00", "1", 0.01, 0.01, 0.01, CType(0, GBasic.GDeclaration.ERoundDoubleMode), CType(0, GBasic.GDeclaration.ERoundDoubleMode), "EUR", True, False)
        ' The other currencies differ from the first: currency type "2" instead of "1", cash
        ' precision 0.05 instead of 0.01, and SymbolFirst True. Both rounding modes are the enum
        ' value 0. CurrencyType is a string that AddNewTCurrency converts with CShort.
        AddNewTCurrency(Code.Value, "756", "CHF", GGlobal.MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLFRANCSUISSE), "###,###,##0.00", "2", 0.01, 0.05, 0.01, CType(0, GBasic.GDeclaration.ERoundDoubleMode), CType(0, GBasic.GDeclaration.ERoundDoubleMode), "CHF", True, True)
        AddNewTCurrency(Code.Value, "840", "$", GGlobal.MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLDOLLARS), "###,###,##0.00", "2", 0.01, 0.05, 0.01, CType(0, GBasic.GDeclaration.ERoundDoubleMode), CType(0, GBasic.GDeclaration.ERoundDoubleMode), "USD", True, True)
        AddNewTCurrency(Code.Value, "826", "£", GGlobal.MMessage.FindMessage(MyDomainCurrencyLabel, ETCurrencyLabel.ETCLLIVRE), "###,###,##0.00", "2", 0.01, 0.05, 0.01, CType(0, GBasic.GDeclaration.ERoundDoubleMode), CType(0, GBasic.GDeclaration.ERoundDoubleMode), "GBP", True, True)

        'Définition des Taxes
        AddNewTaxAndTaxPeriod(mvarCode.Value, GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeEXO), GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelEXO), System.DateTime.Today(), 0)
        ' Each tax gets one period starting today. The rates 5.5 and 19.6 are stored as given, and
        ' the first tax gets 0.
        AddNewTaxAndTaxPeriod(mvarCode.Value, GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeTVA5), GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelTVA5), System.DateTime.Today(), 5.5)
        AddNewTaxAndTaxPeriod(mvarCode.Value, GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxCodeTVA19), GGlobal.MMessage.FindMessage(MyDomainDefaultDataLabel, EDefaultDataLabel.EDDLTaxLabelTVA19), System.DateTime.Today(), 19.6)


        'Définition des InfoList principales
        AddNewInfoList("GRAT", GDeclaration.EInfoListType.ESysSaleDiscount)
        AddNewInfoList("NAT", GDeclaration.EInfoListType.ESysNationality)
        ' The nationality codes are literal strings, and only their labels come from the message
        ' tables.
        AddNewInfoListItem("NAT", "F", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILFrench))
        AddNewInfoListItem("NAT", "GB", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILBritish))
        AddNewInfoListItem("NAT", "D", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILGerman))
        AddNewInfoListItem("NAT", "E", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILSpanish))
        AddNewInfoListItem("NAT", "I", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILItalian))
        AddNewInfoListItem("NAT", "CH", GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, EInfoListItemLabel.EILILSwiss))

        AddNewInfoList("CCTYP", GDeclaration.EInfoListType.ESysContractCustomerType)
        ' These calls use the enum overload, which resolves both the code and the label through
        ' the info-list-item message domains.
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEHotel, EInfoListItemLabel.EILILHotel)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPECar, EInfoListItemLabel.EILILCar)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPETo, EInfoListItemLabel.EILILTo)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEInter, EInfoListItemLabel.EILILInter)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEAssoc, EInfoListItemLabel.EILILAssoc)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEEski, EInfoListItemLabel.EILILEski)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPECe, EInfoListItemLabel.EILILCe)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEClub, EInfoListItemLabel.EILILClub)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEAgenc, EInfoListItemLabel.EILILAgenc)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPEHerbe, EInfoListItemLabel.EILILHerbe)
        AddNewInfoListItem("CCTYP", EInfoListItemCode.EILICCTYPENoEntry, EInfoListItemLabel.EILILNoEntry)

        AddNewInfoList("CTYPE", GDeclaration.EInfoListType.ESysClientType)
        ' Passes raw message indexes to FindMessage for both the code and the label instead of
        ' going through the enums.
        AddNewInfoListItem("CTYPE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 10), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 23))

        AddNewInfoList("ECHRE", GDeclaration.EInfoListType.ESysDateOfPayment)
        AddNewInfoListItem("ECHRE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 11), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 16))
        AddNewInfoListItem("ECHRE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 12), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 17))
        AddNewInfoListItem("ECHRE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 13), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 18))

        AddNewInfoList("ECHMO", GDeclaration.EInfoListType.ESysDateOfPaymentType)
        AddNewInfoListItem("ECHMO", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 14), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 19))
        AddNewInfoListItem("ECHMO", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 15), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 20))

        AddNewInfoList("FACPE", GDeclaration.EInfoListType.ESysBillingPeriod)
        AddNewInfoListItem("FACPE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 16), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 21))
        AddNewInfoListItem("FACPE", GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, 17), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, 22))

        ' Adds one country item per CountryCodeEnum member. The item code is the member name and
        ' the label is message 79 at the member's integer value, so a member named X with value 5
        ' gives code "X" and label FindMessage(79, 5).
        AddNewInfoList("COUNT", GDeclaration.EInfoListType.ESysCountryCode)
        Dim lfound As Boolean
        Dim lEnumCode As String = String.Empty
        Dim lCountryCode As GDeclaration.CountryCodeEnum

        ' Option Strict Off lets each boxed value from GetValues convert implicitly to the enum
        ' loop variable.
        For Each lCountryCode In [Enum].GetValues(GetType(GDeclaration.CountryCodeEnum))
            lEnumCode = [Enum].GetName(GetType(GDeclaration.CountryCodeEnum), lCountryCode)
            AddNewInfoListItem("COUNT", lEnumCode, GGlobal.MMessage.FindMessage(79, CInt(lCountryCode)))
        Next


        'Définition des infos complémentaires principales
        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 0), "GRAT", mvarCode.Value, GGlobal.MMessage.FindMessage(52, 1), 0, 128, "", GDeclaration.EMoreInfoType.EMITList, False, False, False, False, Now, Now)

        ' Text more-infos have no info list link and are not system entries. From the next call
        ' on, the last Boolean flag (InfoSys) is True. The first call above is the only list-type
        ' entry and is linked to the "GRAT" list of this company.
        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 2), "", "", GGlobal.MMessage.FindMessage(52, 3), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, False, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 4), "", "", GGlobal.MMessage.FindMessage(52, 5), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, False, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 6), "", "", GGlobal.MMessage.FindMessage(52, 7), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 8), "", "", GGlobal.MMessage.FindMessage(52, 9), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 10), "", "", GGlobal.MMessage.FindMessage(52, 11), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 16), "", "", GGlobal.MMessage.FindMessage(52, 17), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 30), "", "", GGlobal.MMessage.FindMessage(52, 31), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 32), "", "", GGlobal.MMessage.FindMessage(52, 33), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 12), "", "", GGlobal.MMessage.FindMessage(52, 13), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 18), "", "", GGlobal.MMessage.FindMessage(52, 19), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 20), "", "", GGlobal.MMessage.FindMessage(52, 21), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 22), "", "", GGlobal.MMessage.FindMessage(52, 23), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 24), "", "", GGlobal.MMessage.FindMessage(52, 25), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 26), "", "", GGlobal.MMessage.FindMessage(52, 27), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        AddNewMoreInfo(mvarCode.Value, GGlobal.MMessage.FindMessage(52, 28), "", "", GGlobal.MMessage.FindMessage(52, 29), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, False, False, True, Now, Now)

        Dim lIndex As Integer
        For lIndex = 1 To 5 Step 1
            ' Adds five numbered multiline entries. Each code is the trimmed message text followed
            ' by 1 to 5, so text "T" gives codes "T1" to "T5". The label appends the same digit to
            ' its message text but is not trimmed.
            AddNewMoreInfo(mvarCode.Value, Trim(GGlobal.MMessage.FindMessage(52, 14)) & CStr(lIndex), "", "", GGlobal.MMessage.FindMessage(52, 15) & CStr(lIndex), 0, 128, "", GDeclaration.EMoreInfoType.EMITText, False, True, False, True, Now, Now)
        Next

        ' Points the book fields at the more-info codes created above. Only the in-memory object
        ' changes here, and the values are saved when Init later calls Update.
        mvarFreeBookSaleDiscount_CompanyCode.Value = Me.Code.Value
        mvarFreeBookSaleDiscount_Code.Value = GGlobal.MMessage.FindMessage(52, 0)
        mvarFreeBookInfo1_CompanyCode.Value = Me.Code.Value
        mvarFreeBookInfo1_Code.Value = GGlobal.MMessage.FindMessage(52, 2)
        mvarFreeBookInfo2_CompanyCode.Value = Me.Code.Value
        mvarFreeBookInfo2_Code.Value = GGlobal.MMessage.FindMessage(52, 4)

        mvarTermBookInfo_CompanyCode.Value = Me.Code.Value
        mvarTermBookInfo_Code.Value = GGlobal.MMessage.FindMessage(52, 6)

        ' 1 - Ajout des présentations par défaut
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTProductCategory)
        ' The payment presentation also re-sorts the collected payment types. Each presentation
        ' commits on its own, while the other seed helpers pass False.
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTConsumerCategory)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTValidityCategory)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTPriceCategory)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTProduct)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTB2BCustomer)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTPayment)
        AddNewDataPresentation(Code, GDeclaration.EDataType.EDTSaleProfile)

        ' 2 - Ajout des configurations généraules
        With (GGlobal.GDI.GDConfig)
            ' These defaults refer to records created above: the term and cash payment types and
            ' currency "978". The validity period runs from now to one year later.
            .TermPayment_Code.Value = GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCTERM)
            .TermPayment_CompanyCode.Value = Me.Code.Value
            .CashPayment_Code.Value = GGlobal.MMessage.FindMessage(MyDomainPaymentTypeCode, EPaymentTypeCode.EPTCESP)
            .CashPayment_CompanyCode.Value = Me.Code.Value
            .MainCurrency_Code.Value = "978"
            .MainCurrency_CompanyCode.Value = Me.Code.Value
            .StartDate.Value = Now
            .EndDate.Value = DateAdd(Microsoft.VisualBasic.DateInterval.Year, 1, Now)
            .NewFontsCodingUnit.Value = True
            .UseControlTicketNumber.Value = True
            .SaleProfileWithInventory.Value = False
        End With

        ' Each later assignment overwrites lfound, so a failed config insert or currency lookup
        ' does not stop the method.
        lfound = GMConfig.AddNew(GGlobal.GDI.GDConfig, False)

        ' Both lookups load the currency "978" created above, one into GDI.MainCurrency and one
        ' into GDI.EuroCurrency.
        lfound = GGlobal.GDI.FindCurrency(New GBString(Me.Code.Value), New GBString("978"), GGlobal.GDI.MainCurrency)

        lfound = GGlobal.GDI.FindCurrency(New GBString(Me.Code.Value), New GBString("978"), GGlobal.GDI.EuroCurrency)
    End Sub


    ''' <summary>
    ''' Inserts without commit and appends the payment type to _paymentTypesOrder only if the insert
    ''' succeeded. A failed insert leaves no entry, and the remaining types keep their relative
    ''' order. UseCashDrawer is False for every seeded type.
    ''' </summary>
    Private Sub AddNewPaymentType(CompanyCode As String, Code As String, Label As String, PrincipalCurrency As Boolean, DefaultCurrency_CompanyCode As String, DefaultCurrency As String, SelectCurrency As Boolean, Tape As Short, DisplayOrder As Byte, Cash As Boolean)
        ' 1 - Ajout de base de donnée

        Dim lPaymentType As New GPaymentType()

        lPaymentType.CompanyCode.Value = CompanyCode
        lPaymentType.Code.Value = Code
        lPaymentType.Label.Value = Label
        lPaymentType.PrincipalCurrency.Value = PrincipalCurrency
        lPaymentType.DefaultCurrency_CompanyCode.Value = DefaultCurrency_CompanyCode
        lPaymentType.DefaultCurrency.Value = DefaultCurrency
        lPaymentType.SelectCurrency.Value = SelectCurrency
        lPaymentType.Tape = Tape
        lPaymentType.DisplayOrder = DisplayOrder
        lPaymentType.Cash.Value = Cash
        lPaymentType.UseCashDrawer.Value = False

        If lPaymentType.AddNew(GCommit:=False) Then
            _paymentTypesOrder.Add(lPaymentType)
        End If
    End Sub

    Private Sub AddNewTCurrency(ByVal CompanyCode As String, ByVal Code As String, ByVal CodeAlpha As String, ByVal Label As String, ByVal Format_Renamed As String, ByVal CurrencyType As String, ByVal CurrencyPrecision As Double, ByVal CashPrecision As Double, ByVal BusinessRound As Double, ByVal BusinessRoundRule As GBasic.GDeclaration.ERoundDoubleMode, ByVal CashRoundRule As GBasic.GDeclaration.ERoundDoubleMode, ByVal CodeIso As String, ByVal WithBlank As Boolean, ByVal SymbolFirst As Boolean)
        ' 1 - Ajout de base de donnée
        Dim lCurrency As New GCurrency
        Dim lAddNewres As Boolean
        lCurrency.CompanyCode.Value = CompanyCode
        lCurrency.Code.Value = Code
        lCurrency.CodeAlpha.Value = CodeAlpha
        lCurrency.Label.Value = Label
        lCurrency.CFormat.Value = Format_Renamed
        ' CShort converts the string type code, and a non-numeric string throws
        ' InvalidCastException, which would abort the seeding.
        lCurrency.CurrencyType = CShort(CurrencyType)
        lCurrency.CurrencyPrecision.Value = CurrencyPrecision
        lCurrency.CashPrecision.Value = CashPrecision
        lCurrency.BusinessRound.Value = BusinessRound
        lCurrency.BusinessRoundRule = BusinessRoundRule
        lCurrency.CashRoundRule = CashRoundRule
        lCurrency.CodeIso.Value = CodeIso
        lCurrency.WithBlank.Value = WithBlank
        lCurrency.SymbolFirst.Value = SymbolFirst
        lAddNewres = lCurrency.AddNew(False)

    End Sub

    ''' <summary>
    ''' Creates the tax, then one period from StartDate at the given rate wrapped in GBDouble and
    ''' GBDate. The period is added only when the tax insert succeeded, and neither result reaches
    ''' the caller.
    ''' </summary>
    Private Sub AddNewTaxAndTaxPeriod(ByVal CompanyCode As String, ByVal Code As String, ByVal Label As String, ByVal StartDate As Date, ByVal Rate_Renamed As Double)
        Dim lAddNewres As Boolean
        Dim lGBDouble As New GBDouble
        Dim lGBDate As New GBDate
        Dim lTax As New GTax

        lTax.CompanyCode.Value = CompanyCode
        lTax.Code.Value = Code
        lTax.Label.Value = Label
        lGBDouble.Value = Rate_Renamed
        lGBDate.Value = StartDate

        lAddNewres = lTax.AddNew(False)

        If lAddNewres Then lAddNewres = lTax.AddNewPeriod(lGBDate, lGBDouble, False)
    End Sub

    ''' <summary>
    ''' The company code comes from mvarCode rather than from a parameter, so lists always belong to
    ''' this instance. The insert result is discarded.
    ''' </summary>
    Private Sub AddNewInfoList(ByVal Code As String, ByVal Type As GDeclaration.EInfoListType)
        ' 1 - Ajout par interface 
        Dim lAddNewres As Boolean
        Dim lInfoList As New GInfoList
        With lInfoList
            .CompanyCode.Value = mvarCode.Value
            .Code.Value = Code
            .Label.Value = GGlobal.MMessage.FindMessage(49, Type)
            .Type = Type
            lAddNewres = .AddNew(False)
        End With
    End Sub

    ''' <summary>
    ''' Like AddNewInfoList, it ties the item to this instance's company, and a failed insert is not
    ''' reported.
    ''' </summary>
    Private Sub AddNewInfoListItem(ByVal InfoList_Code As String, ByVal Code As String, ByVal Label As String)
        ' 1 - Ajout par interface 
        Dim lAddNewres As Boolean
        Dim lInfoListItem As New GInfoListItem

        With lInfoListItem
            .CompanyCode.Value = mvarCode.Value
            .InfoList_Code.Value = InfoList_Code
            .Code.Value = Code
            .Label.Value = Label
            lAddNewres = .AddNew(False)
        End With
    End Sub
    ''' <summary>
    ''' Resolves both enums through their own message domains, then adds the item through the string
    ''' overload.
    ''' </summary>
    Private Sub AddNewInfoListItem(ByVal InfoList_Code As String, ByVal MCode As EInfoListItemCode, ByVal MLabel As EInfoListItemLabel)
        AddNewInfoListItem(InfoList_Code, GGlobal.MMessage.FindMessage(MyDomainInfoListItemCode, CInt(MCode)), GGlobal.MMessage.FindMessage(MyDomainInfoListItemLabel, CInt(MLabel)))
    End Sub
    ''' <summary>
    ''' Every seeded more-info is made visible. The InfoListCode and InfoListCompanyCode parameters
    ''' come in that order, which is the reverse of how callers might pair them.
    ''' </summary>
    Private Sub AddNewMoreInfo(ByVal CompanyCode As String, ByVal Code As String, ByVal InfoListCode As String, ByVal InfoListCompanyCode As String, ByVal Label As String, ByVal MinLength As Short, ByVal MaxLength As Short, ByVal Format As String, ByVal MIType As GDeclaration.EMoreInfoType, ByVal FreeEdit As Boolean, ByVal MultiLine As Boolean, ByVal ProcessType As Boolean, ByVal InfoSys As Boolean, ByVal InsertDate As Date, ByVal UpdateDate As Date)
        Dim lAddNewres As Boolean
        Dim lMoreInfo As New GMoreInfo
        With lMoreInfo
            .CompanyCode.Value = CompanyCode
            .Code.Value = Code
            .InfoListCode.Value = InfoListCode
            .InfoList_CompanyCode.Value = InfoListCompanyCode
            .Label.Value = Label
            .MinLength = MinLength
            .MaxLength = MaxLength
            .Format.Value = Format
            .MIType = MIType
            .FreeEdit.Value = FreeEdit
            .MultiLine.Value = MultiLine
            ' VB converts False to 0 and True to -1, so the Boolean becomes enum value 0 or -1.
            ' Every call in this class passes False.
            .ProcessType = CType(CInt(ProcessType), GDeclaration.EMoreInfoProcess)
            .InfoSys.Value = InfoSys
            .Visible.Value = True
            .InsertDate.Value = InsertDate
            .UpdateDate.Value = UpdateDate
            lAddNewres = lMoreInfo.AddNew(False)
        End With
    End Sub

    ''' <summary>
    ''' Builds a name-based presentation for one data type and commits it on its own. Only the
    ''' payment type uses a custom sort order, after UpdatePaymentTypeSortOrder has written the
    ''' order collected in _paymentTypesOrder.
    ''' </summary>
    Private Function AddNewDataPresentation(companyCode As GBString, dataType As GDeclaration.EDataType) As Boolean
        Dim lDataPresentation As New GDataPresentation()
        lDataPresentation.CompanyCode = companyCode
        lDataPresentation.DataType = dataType
        lDataPresentation.Representation = GDeclaration.ERepresentation.ERName

        If dataType = GDeclaration.EDataType.EDTPayment Then
            GGlobal.GDI.UpdatePaymentTypeSortOrder(_paymentTypesOrder, True)
            lDataPresentation.SortOrder = GBasic.GDeclaration.ESortOrder.ESOCustom
        Else
            lDataPresentation.SortOrder = GBasic.GDeclaration.ESortOrder.ESORepresentation
        End If

        Return lDataPresentation.AddNew(commit:=True)
    End Function

    ''' <summary>
    ''' Values are message indexes within the payment type code domain. The matching label enum uses
    ''' the same number for each type, for example 6 for cash in both.
    ''' </summary>
    Private Enum EPaymentTypeCode
        EPTCCB = 2
        EPTCCCP = 3
        EPTCCHQ = 4
        EPTCDEV = 5
        EPTCESP = 6
        EPTCTERM = 7
        EPTCTRAV = 8
    End Enum

    Private Enum EPaymentTypeLabel
        EPTLCarteBleue = 2
        EPTLCcp = 3
        EPTLCheque = 4
        EPTLDevise = 5
        EPTLEspece = 6
        EPTLTerme = 7
        EPTLTraveller = 8
    End Enum

    ''' <summary>
    ''' Message indexes within the currency label domain. The numbers are not consecutive.
    ''' </summary>
    Private Enum ETCurrencyLabel
        ETCLEURO = 1
        ETCLFRANCSUISSE = 2
        ETCLDOLLARS = 5
        ETCLLIVRE = 6
    End Enum

    ''' <summary>
    ''' Indexes in the default-data message domain. For each tax, the code and label indexes are
    ''' consecutive, code first.
    ''' </summary>
    Private Enum EDefaultDataLabel
        EDDLCalendarLabel = 0
        EDDLPeriodTypeCode = 1
        EDDLPeriodTypeLabel = 2
        EDDLPriceGroupLabel = 3
        EDDLTaxCodeEXO = 4
        EDDLTaxLabelEXO = 5
        EDDLTaxCodeTVA5 = 6
        EDDLTaxLabelTVA5 = 7
        EDDLTaxCodeTVA19 = 8
        EDDLTaxLabelTVA19 = 9
        EDDLPriceGroupGeski = 10
    End Enum

    ''' <summary>
    ''' The code and label enums are separate index spaces whose numbers do not match: the hotel
    ''' code is 0, but its label is 6.
    ''' </summary>
    Private Enum EInfoListItemCode
        EILICCTYPEHotel = 0
        EILICCTYPECar = 1
        EILICCTYPETo = 2
        EILICCTYPEInter = 3
        EILICCTYPEAssoc = 4
        EILICCTYPEEski = 5
        EILICCTYPECe = 6
        EILICCTYPEClub = 7
        EILICCTYPEAgenc = 8
        EILICCTYPEHerbe = 9
        EILICCTYPENoEntry = 10
        EILICECHRE30J = 11
        EILICECHRE60J = 12
        EILICECHRE90J = 13
        EILICECHMOFMois = 14
        EILICECHMOFactu = 15
        EILICFACPEAv15 = 16
        EILICFACPEAp15 = 17
    End Enum

    Private Enum EInfoListItemLabel
        EILILFrench = 0
        EILILBritish = 1
        EILILGerman = 2
        EILILSpanish = 3
        EILILItalian = 4
        EILILSwiss = 5
        EILILHotel = 6
        EILILCar = 7
        EILILTo = 8
        EILILInter = 9
        EILILAssoc = 10
        EILILEski = 11
        EILILCe = 12
        EILILClub = 13
        EILILAgenc = 14
        EILILHerbe = 15
        EILIL30J = 16
        EILIL60J = 17
        EILIL90J = 18
        EILILFMois = 19
        EILILFactu = 20
        EILILAv15 = 21
        EILILAp15 = 22
        EILILNoEntry = 23
    End Enum

#End Region

    ' Initialisation
    Private Sub Class_Initialize_Renamed()
        ' Initialisation du code société

        mvarCode.Value = ""
        ' The constructor resets each listed field: strings to empty, counters to 0, Status to 1,
        ' Valid and UseTax to True, both dates to Now, Logo to Nothing and B2BOrderBy to EOCCCode.
        ' Fields not listed, such as the mail server, second currency, book info and report info
        ' fields, keep what their own wrapper constructors set.
        mvarName.Value = ""
        mvarAddress1.Value = ""
        mvarAddress2.Value = ""
        mvarAddress3.Value = ""
        mvarPostCode.Value = ""
        mvarTown.Value = ""
        mvarCountry.Value = ""
        mvarTelephonNumber.Value = ""
        mvarFaxNumber.Value = ""
        mvarMail.Value = ""
        mvarContactName.Value = ""
        mvarExternRef.Value = ""
        mvarActivityCode.Value = ""
        mvarLegalStatus.Value = ""
        mvarCapital.Value = ""
        mvarComment.Value = ""
        mvarAutorisation = 0
        mvarCashDeskLimit = 0
        mvarActCalendar_Code.Value = ""
        mvarActCalendar_CompanyCode.Value = ""
        mvarDayCalendar_Code.Value = ""
        mvarDayCalendar_CompanyCode.Value = ""
        mvarWeaCalendar_Code.Value = ""
        mvarWeaCalendar_CompanyCode.Value = ""
        mvarStatus = 1
        mvarValid.Value = True
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarDuplicateSupport_CompanyCode.Value = ""
        mvarDuplicateSupport_Code.Value = ""
        mvarReceiptSupport_CompanyCode.Value = ""
        mvarReceiptSupport_Code.Value = ""
        mvarCDuplicateSupport_CompanyCode.Value = ""
        mvarCDuplicateSupport_Code.Value = ""
        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarActCalendar_Type.Value = 0
        mvarWeaCalendar_Type.Value = 0
        mvarDayCalendar_Type.Value = 0
        mvarLogo = Nothing
        mvarTaxID.Value = ""
        mvarWithDongle.Value = False
        mvarCDKOrderLimit = 0
        mvarUseTax.Value = True
        mvarB2BOrderBy = GDeclaration.EOrderContractCustomer.EOCCCode
        mvarMailServerPort = 0
    End Sub

    ''' <summary>
    ''' Runs the field reset on every construction, including the instances GetAllCompanies and
    ''' GetCompanyByCode pass to the data layer for filling.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#Region "IbanRelated"

    ''' <summary>
    ''' Removes every IBAN link of this company, keyed only by its Code wrapper.
    ''' </summary>
    Public Function DeleteAllIbanLink() As Boolean
        Return GGlobal.MCompany.DeleteAllIbanLink(Me.mvarCode)
    End Function

    ''' <summary>
    ''' Passes this company's code as the first and third arguments, with the account code between
    ''' them.
    ''' </summary>
    Public Function AddAnIban(ByRef pAccountCode As GBString) As Boolean
        Return GGlobal.MCompany.AddAnIban(Me.mvarCode, pAccountCode, Me.mvarCode)
    End Function

    ''' <summary>
    ''' Asks for links whose configuration flag is True and passes Nothing for the exploitation
    ''' flag. FindExploitDataSuppliers swaps the two.
    ''' </summary>
    Public Function FindConfigDataSuppliers(ByRef SupplierCompanyCodes As GCollectionGCompanyCode) As Boolean
        Return GGlobal.MCompany.FindAllCompanyLink(mvarCode, New GBBoolean(True), Nothing, SupplierCompanyCodes)
    End Function

    Public Function FindExploitDataSuppliers(ByRef SupplierCompanyCodes As GCollectionGCompanyCode) As Boolean
        Return GGlobal.MCompany.FindAllCompanyLink(mvarCode, Nothing, New GBBoolean(True), SupplierCompanyCodes)
    End Function

    ''' <summary>
    ''' The count is compared with 1 because AddNew links each company to itself. Before
    ''' InitCompanySuppliers has run, the collection is the empty one from construction, and this
    ''' returns False.
    ''' </summary>
    Public Function IsOtherConfigSuppliers() As Boolean
        Return Me.ConfigCompanys.Count > 1
    End Function

    Public Function IsOtherExploitSuppliers() As Boolean
        Return Me.ExploitCompanys.Count > 1
    End Function
    ''' <summary>
    ''' The Boolean results are ignored. Because the properties are passed ByRef, any collection the
    ''' data layer returns is written back through the setters.
    ''' </summary>
    Public Sub InitCompanySuppliers()
        FindConfigDataSuppliers(Me.ConfigCompanys)
        FindExploitDataSuppliers(Me.ExploitCompanys)
    End Sub


    ''' <summary>
    ''' Deletes every company link keyed by this company's code, with the commit choice forwarded.
    ''' </summary>
    Public Function DeleteAllCompanySupplier(GCommit As Boolean) As Boolean
        DeleteAllCompanySupplier = GGlobal.MCompany.DeleteAllCompanyLink(mvarCode, GCommit)
    End Function

    ''' <summary>
    ''' With suppliers, the SQL equality fragment covers every code in ConfigCompanys, so
    ''' InitCompanySuppliers must run first. Without suppliers, it covers only this company's code.
    ''' </summary>
    Public Function ConfigCodeToSQLEgal(WithSuppliers As Boolean) As String
        If WithSuppliers Then
            Return mvarConfigCompanys.VBToSQLEgal()
        Else
            Return mvarCode.VBtoSQLEgal()
        End If
    End Function
    ''' <summary>
    ''' The inequality counterpart of ConfigCodeToSQLEgal, with the same dependency on
    ''' InitCompanySuppliers.
    ''' </summary>
    Public Function ConfigCodeToSQLDiff(WithSuppliers As Boolean) As String
        If WithSuppliers Then
            Return mvarConfigCompanys.VBToSQLDiff()
        Else
            Return mvarCode.VBtoSQLDiff()
        End If
    End Function

    ''' <summary>
    ''' The same choice as ConfigCodeToSQLEgal, but it uses the exploitation supplier collection.
    ''' </summary>
    Public Function ExploitCodeToSQLEgal(WithSuppliers As Boolean) As String
        If WithSuppliers Then
            Return mvarExploitCompanys.VBToSQLEgal()
        Else
            Return mvarCode.VBtoSQLEgal()
        End If
    End Function

    ''' <summary>
    ''' The inequality form over the exploitation suppliers, or over this company's code alone.
    ''' </summary>
    Public Function ExploitCodeToSQLDiff(WithSuppliers As Boolean) As String
        If WithSuppliers Then
            Return mvarExploitCompanys.VBToSQLDiff()
        Else
            Return mvarCode.VBtoSQLDiff()
        End If
    End Function

#End Region

#Region "Labels multi-langues management"

    ''' <summary>
    ''' A company's localized labels are keyed by its code repeated, with 0 as the third key and the
    ''' ECompany object type.
    ''' </summary>
    Public Function DeleteLocalizedLabels(GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.Code, Me.Code, 0, GDeclaration.ELocalizationObjectType.ECompany, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(Language As GDeclaration.EListLanguage, GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.Code, Me.Code, 0, GDeclaration.ELocalizationObjectType.ECompany, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(LabelView As GLabelView, GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(Me.Code, Me.Code, 0, LabelView, GDeclaration.ELocalizationObjectType.ECompany, GCommit)
    End Function

    ''' <summary>
    ''' Tries the requested language, then the default language, then the stored company name tagged
    ''' with the default language. False means both that no localized label exists and that the
    ''' company itself was not found. With English requested and only a French default label stored,
    ''' the French label is returned.
    ''' </summary>
    Public Shared Function FindBestLabel(CompanyCode As GBasic.GBString, ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim lCompany = New GCompany
        If FindBestLocalizedLabel(CompanyCode, ExpectedLanguage, Label) Then
            Return True
        Else
            If GGlobal.GDI.FindCompany(CompanyCode, lCompany) Then
                Label.Label = lCompany.Name.Value
                Label.Language = GGlobal.GDI.DefaultLanguage
                Return True
            Else
                Return False
            End If
        End If
    End Function


    ''' <summary>
    ''' This overload never fails: it falls back to the Name of the company object it was given,
    ''' without looking the company up again.
    ''' </summary>
    Public Shared Function FindBestLabel(Company As GCompany, ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim pLabel = New GLabelView

        If Not FindBestLocalizedLabel(Company.Code, ExpectedLanguage, pLabel) Then
            pLabel.Label = Company.Name.Value
            pLabel.Language = GGlobal.GDI.DefaultLanguage
        End If

        Return pLabel
    End Function

    Private Shared Function FindBestLocalizedLabel(CompanyCode As GBasic.GBString, ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' Skips the second lookup when the requested language is already the default, so the same
        ' row is not queried twice.
        Return FindCompanyLabel(CompanyCode, ExpectedLanguage, Label) OrElse ((Not ExpectedLanguage = GGlobal.GDI.DefaultLanguage) AndAlso FindCompanyLabel(CompanyCode, GGlobal.GDI.DefaultLanguage, Label))
    End Function

    Public Shared Function FindCompanyLabel(CompanyCode As GBasic.GBString, Language As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        ' Uses the same composite key as the add and delete methods: the code twice, 0, and
        ' ECompany.
        Return MLocalizedLabel.Find(CompanyCode, CompanyCode, 0, Language, GDeclaration.ELocalizationObjectType.ECompany, Label)
    End Function

    Public Shared Function FindAllLabels(CompanyCode As GBasic.GBString) As GLabelView()
        ' Returns every stored language for the company, using the same key without a language
        ' filter.
        Return MLocalizedLabel.FindAll(CompanyCode, CompanyCode, 0, GDeclaration.ELocalizationObjectType.ECompany)
    End Function

#End Region

End Class
