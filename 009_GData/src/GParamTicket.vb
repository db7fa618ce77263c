' Holds the settings that bind one ticket to one price group (validity, pricing, tax, printing,
' supports, refund, reload and pay-later contracts) in wrapper-typed fields behind plain get/set
' properties. Persistence, linking, copying and lookup are forwarded to GGlobal.MTicket, and one
' lookup goes to GGlobal.MMoreInfo; this instance is passed along as the record. The constructor
' sets field defaults through Class_Initialize_Renamed before any caller can read them. AddNew and
' Update run Mandatory first; it registers at most one error through GGlobal.GDI.Error and returns
' False, so the store call is skipped. Apart from a ticket lookup in LinkTicket and
' UpdateLinkTicket, the other operations reach the store with no check here, and each GCommit flag
' is passed on unchanged.
Option Strict Off
Option Explicit On

Imports GBasic

Public Class GParamTicket

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGParamTicket

    ''' <summary>
    ''' Error codes that Mandatory hands to GGlobal.GDI.Error.Init. Each member is one more than the
    ''' one before it, giving CompanyCode 0, PriceGroupCode 1, TicketCode 2 and PriceMode 3.
    ''' Inserting a member in the middle shifts the code of every member after it.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryPriceGroupCode = EMandatoryCompanyCode + 1
        EMandatoryTicketCode = EMandatoryPriceGroupCode + 1
        EMandatoryPriceMode = EMandatoryTicketCode + 1
    End Enum

    ''' <summary>
    ''' Held as a Byte. The constructor assigns the enum value ERecordStatus.ERSCreated, which
    ''' converts implicitly because Option Strict is Off. Nothing else in this class changes it
    ''' after that.
    ''' </summary>
    Private mvarStatus As Byte
    ''' <summary>
    ''' Mandatory rejects an empty value here. LinkTicket and UpdateLinkTicket also pass this value
    ''' in the company position of their ticket lookup.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString

    ''' <summary>
    ''' Price group key pair. Both parts must be non-empty for AddNew and Update to proceed.
    ''' FindLinkMoreInfo and FindLinkTicket build a GCodeAndCompany from this pair, with the code
    ''' first and the company second.
    ''' </summary>
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString
    Private mvarPriceGroup_Code As New GBasic.GBString
    ''' <summary>
    ''' Ticket key. Ticket_CompanyCode and Ticket_Code must both be non-empty to pass Mandatory.
    ''' Ticket_MinUnit is a plain Short rather than a wrapper; the initializer never assigns it, so
    ''' it stays 0 until a caller sets it.
    ''' </summary>
    Private mvarTicket_CompanyCode As New GBasic.GBString
    Private mvarTicket_Code As New GBasic.GBString
    Private mvarTicket_MinUnit As Short

    ''' <summary>
    ''' Starts as EVDMNone.
    ''' </summary>
    Private mvarValidityDateType As GDeclaration.EValidityDateMode

    ''' <summary>
    ''' The initializer sets the unit to ERUNone but leaves Duration's own value as the wrapper
    ''' constructs it.
    ''' </summary>
    Private mvarDuration As New GBasic.GBDouble
    Private mvarDurationUnit As GDeclaration.ERefUnit

    Private mvarWithoutUsage As New GBasic.GBBoolean

    ''' <summary>
    ''' Starts as a null date through SetDateNull rather than any real date, so readers must allow
    ''' for the null state.
    ''' </summary>
    Private mvarValidityDate As New GBasic.GBDate

    Private mvarEndSeason As New GBasic.GBBoolean

    Private mvarPrintable As New GBasic.GBBoolean
    Private mvarOnePrinting As New GBasic.GBBoolean
    Private mvarDuplicate As New GBasic.GBBoolean
    ''' <summary>
    ''' Starts as ETPMAutomaticPrice. Mandatory's ETPMNone check therefore trips only when a caller
    ''' explicitly sets ETPMNone.
    ''' </summary>
    Private mvarPriceMode As GDeclaration.ETicketPriceMode
    Private mvarTax_CompanyCode As New GBasic.GBString
    Private mvarTaxCode As New GBasic.GBString
    Private mvarDefaultPrice As New GBasic.GBBoolean
    Private mvarProrataPrice As New GBasic.GBBoolean
    Private mvarDiscount As New GBasic.GBBoolean

    Private mvarValid As New GBasic.GBBoolean
    Private mvarVariableSupport As New GBasic.GBBoolean
    Private mvarCalendar_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' Generic enum wrapper whose value starts at 0; it is not tied to a named enum type in this
    ''' class.
    ''' </summary>
    Private mvarCalendar_Type As New GBasic.GBEnum
    Private mvarCalendar_Code As New GBasic.GBString

    ''' <summary>
    ''' Stored as an Integer even though the property exposes ESaleValidityRule. Conversions in both
    ''' directions are implicit under Option Strict Off. The initializer sets it to ESVRStart.
    ''' </summary>
    Private mvarSaleValidityRule As Integer

    Private mvarSupport_CompanyCode As New GBasic.GBString
    Private mvarSupport_Code As New GBasic.GBString

    ''' <summary>
    ''' Refund ticket key. Its minimum unit is a GBInteger wrapper, unlike the Short used for
    ''' Ticket_MinUnit. The initializer leaves all three fields as their wrappers construct them.
    ''' </summary>
    Private mvarRefundTicket_CompanyCode As New GBasic.GBString
    Private mvarRefundTicket_Code As New GBasic.GBString
    Private mvarRefundTicket_MinUnit As New GBasic.GBInteger

    ''' <summary>
    ''' The fields from CRetraining through CVariableSupport start False or empty. CRetrainingType
    ''' starts as ERTTicket.
    ''' </summary>
    Private mvarCRetraining As New GBasic.GBBoolean
    Private mvarCDuplicate As New GBasic.GBBoolean
    Private mvarCSupport_CompanyCode As New GBasic.GBString
    Private mvarCSupport_Code As New GBasic.GBString
    Private mvarCVariableSupport As New GBasic.GBBoolean
    Private mvarCRetrainingType As GDeclaration.ERetrainingType

    ''' <summary>
    ''' Reload group ticket key pair; both parts start empty.
    ''' </summary>
    Private mvarReloadGroupTicket_CompanyCode As New GBasic.GBString
    Private mvarReloadGroupTicket_Code As New GBasic.GBString

    ''' <summary>
    ''' Starts as ETPTNone, with PermissionNumberOfUnits starting at 0.
    ''' </summary>
    Private mvarPermissionType As GDeclaration.ETicketPermissionType
    Private mvarPermissionNumberOfUnits As New GBasic.GBLong

    ''' <summary>
    ''' Two independent pay-later contract triples, each with a code, a company and a type. Both
    ''' types start as ETPCTNone and all four strings start empty.
    ''' </summary>
    Private mvarPaylaterContractOver_CompanyCode As New GBasic.GBString
    Private mvarPaylaterContractOver_Code As New GBasic.GBString
    Private mvarPaylaterContractOver_Type As GDeclaration.ETicketPaylaterContractType
    Private mvarPaylaterContractRefund_CompanyCode As New GBasic.GBString
    Private mvarPaylaterContractRefund_Code As New GBasic.GBString
    Private mvarPaylaterContractRefund_Type As GDeclaration.ETicketPaylaterContractType

    ''' <summary>
    ''' Printing-format key pair; the initializer never assigns it.
    ''' </summary>
    Private mvarDuplicatePrintingFormat_Code As New GBasic.GBString
    Private mvarDuplicatePrintingFormat_CompanyCode As New GBasic.GBString

    ''' <summary>
    ''' The initializer sets DepositAllowed and B2CRequired False. ExternalRef is never assigned
    ''' there.
    ''' </summary>
    Private mvarDepositAllowed As New GBasic.GBBoolean
    Private mvarB2CRequired As New GBasic.GBBoolean
    Private mvarExternalRef As New GBasic.GBString
    Private mvarLinkedCancelable As New GBasic.GBBoolean

    ''' <summary>
    ''' TomorrowSaleAllowed defaults to True, while DepositRequired defaults to False.
    ''' </summary>
    Private mvarTomorrowSaleAllowed As New GBasic.GBBoolean
    Private mvarDepositRequired As New GBasic.GBBoolean

    ''' <summary>
    ''' Each property setter stores the given value with no checks. Nothing is validated until
    ''' AddNew or Update runs Mandatory, so an object can hold incomplete keys until then.
    ''' </summary>
    Property DepositRequired() As GBasic.GBBoolean
        Get
            DepositRequired = mvarDepositRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositRequired = Value
        End Set
    End Property

    Property LinkedCancelable() As GBasic.GBBoolean
        Get
            LinkedCancelable = mvarLinkedCancelable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLinkedCancelable = Value
        End Set
    End Property

    Property TomorrowSaleAllowed() As GBasic.GBBoolean
        Get
            TomorrowSaleAllowed = mvarTomorrowSaleAllowed
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarTomorrowSaleAllowed = Value
        End Set
    End Property

    Public Property B2CRequired() As GBasic.GBBoolean
        Get
            B2CRequired = mvarB2CRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarB2CRequired = Value
        End Set
    End Property

    Public Property DepositAllowed() As GBasic.GBBoolean
        Get
            DepositAllowed = mvarDepositAllowed
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositAllowed = Value
        End Set
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    ''' <summary>
    ''' Reading converts the stored Integer back to the enum without a range check, so the stored
    ''' number comes back unchanged.
    ''' </summary>
    Public Property SaleValidityRule() As GDeclaration.ESaleValidityRule
        Get
            SaleValidityRule = mvarSaleValidityRule
        End Get
        Set(ByVal Value As GDeclaration.ESaleValidityRule)
            mvarSaleValidityRule = Value
        End Set
    End Property

    ''' <summary>
    ''' Accepts any Byte; no status transition rules are enforced here.
    ''' </summary>
    Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Property PriceGroup_CompanyCode() As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Property PriceGroup_Code() As GBasic.GBString
        Get
            PriceGroup_Code = mvarPriceGroup_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_Code = Value
        End Set
    End Property

    Public Property Ticket_CompanyCode() As GBasic.GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property

    Public Property Ticket_Code() As GBasic.GBString
        Get
            Ticket_Code = mvarTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_Code = Value
        End Set
    End Property

    ''' <summary>
    ''' Used together with Ticket_Code and a company code to locate the ticket in LinkTicket,
    ''' UpdateLinkTicket, FindLinkMoreInfo and FindLinkTicket.
    ''' </summary>
    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property

    Property ValidityDateType() As GDeclaration.EValidityDateMode
        Get
            ValidityDateType = mvarValidityDateType
        End Get
        Set(ByVal Value As GDeclaration.EValidityDateMode)
            mvarValidityDateType = Value
        End Set
    End Property

    Property Duration() As GBasic.GBDouble
        Get
            Duration = mvarDuration
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDuration = Value
        End Set
    End Property

    Property DurationUnit() As GDeclaration.ERefUnit
        Get
            DurationUnit = mvarDurationUnit
        End Get
        Set(ByVal Value As GDeclaration.ERefUnit)
            mvarDurationUnit = Value
        End Set
    End Property

    Property WithoutUsage() As GBasic.GBBoolean
        Get
            WithoutUsage = mvarWithoutUsage
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWithoutUsage = Value
        End Set
    End Property

    Property ValidityDate() As GBasic.GBDate
        Get
            ValidityDate = mvarValidityDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarValidityDate = Value
        End Set
    End Property

    Property EndSeason() As GBasic.GBBoolean
        Get
            EndSeason = mvarEndSeason
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarEndSeason = Value
        End Set
    End Property

    Property Printable() As GBasic.GBBoolean
        Get
            Printable = mvarPrintable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrintable = Value
        End Set
    End Property

    Property OnePrinting() As GBasic.GBBoolean
        Get
            OnePrinting = mvarOnePrinting
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarOnePrinting = Value
        End Set
    End Property

    Property Duplicate() As GBasic.GBBoolean
        Get
            Duplicate = mvarDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDuplicate = Value
        End Set
    End Property

    ''' <summary>
    ''' ETPMNone is the one value Mandatory refuses.
    ''' </summary>
    Property PriceMode() As GDeclaration.ETicketPriceMode
        Get
            PriceMode = mvarPriceMode
        End Get
        Set(ByVal Value As GDeclaration.ETicketPriceMode)
            mvarPriceMode = Value
        End Set
    End Property

    Property Tax_CompanyCode() As GBasic.GBString
        Get
            Tax_CompanyCode = mvarTax_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTax_CompanyCode = Value
        End Set
    End Property

    Property TaxCode() As GBasic.GBString
        Get
            TaxCode = mvarTaxCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTaxCode = Value
        End Set
    End Property

    Property DefaultPrice() As GBasic.GBBoolean
        Get
            DefaultPrice = mvarDefaultPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDefaultPrice = Value
        End Set
    End Property

    Property ProrataPrice() As GBasic.GBBoolean
        Get
            ProrataPrice = mvarProrataPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarProrataPrice = Value
        End Set
    End Property

    Property Discount() As GBasic.GBBoolean
        Get
            Discount = mvarDiscount
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDiscount = Value
        End Set
    End Property

    Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Property VariableSupport() As GBasic.GBBoolean
        Get
            VariableSupport = mvarVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVariableSupport = Value
        End Set
    End Property

    Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property

    Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property

    Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property

    Property Support_CompanyCode() As GBasic.GBString
        Get
            Support_CompanyCode = mvarSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_CompanyCode = Value
        End Set
    End Property

    Property Support_Code() As GBasic.GBString
        Get
            Support_Code = mvarSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_Code = Value
        End Set
    End Property

    Property CRetraining() As GBasic.GBBoolean
        Get
            CRetraining = mvarCRetraining
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCRetraining = Value
        End Set
    End Property

    Property CDuplicate() As GBasic.GBBoolean
        Get
            CDuplicate = mvarCDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCDuplicate = Value
        End Set
    End Property

    Property CSupport_CompanyCode() As GBasic.GBString
        Get
            CSupport_CompanyCode = mvarCSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_CompanyCode = Value
        End Set
    End Property

    Property CSupport_Code() As GBasic.GBString
        Get
            CSupport_Code = mvarCSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_Code = Value
        End Set
    End Property

    Public Property CVariableSupport() As GBasic.GBBoolean
        Get
            CVariableSupport = mvarCVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCVariableSupport = Value
        End Set
    End Property

    Public Property CRetrainingType() As GDeclaration.ERetrainingType
        Get
            CRetrainingType = mvarCRetrainingType
        End Get
        Set(ByVal Value As GDeclaration.ERetrainingType)
            mvarCRetrainingType = Value
        End Set
    End Property

    Public Property RefundTicket_CompanyCode() As GBasic.GBString
        Get
            RefundTicket_CompanyCode = mvarRefundTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_CompanyCode = Value
        End Set
    End Property

    Public Property RefundTicket_Code() As GBasic.GBString
        Get
            RefundTicket_Code = mvarRefundTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarRefundTicket_Code = Value
        End Set
    End Property

    Public Property RefundTicket_MinUnit() As GBasic.GBInteger
        Get
            RefundTicket_MinUnit = mvarRefundTicket_MinUnit
        End Get
        Set(ByVal Value As GBasic.GBInteger)
            mvarRefundTicket_MinUnit = Value
        End Set
    End Property

    Property ReloadGroupTicket_CompanyCode() As GBasic.GBString
        Get
            ReloadGroupTicket_CompanyCode = mvarReloadGroupTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_CompanyCode = Value
        End Set
    End Property

    Property ReloadGroupTicket_Code() As GBasic.GBString
        Get
            ReloadGroupTicket_Code = mvarReloadGroupTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_Code = Value
        End Set
    End Property

    Property PermissionType() As GDeclaration.ETicketPermissionType
        Get
            PermissionType = mvarPermissionType
        End Get
        Set(ByVal Value As GDeclaration.ETicketPermissionType)
            mvarPermissionType = Value
        End Set
    End Property

    Property PermissionNumberOfUnits() As GBasic.GBLong
        Get
            PermissionNumberOfUnits = mvarPermissionNumberOfUnits
        End Get
        Set(ByVal Value As GBasic.GBLong)
            mvarPermissionNumberOfUnits = Value
        End Set
    End Property

    Property PaylaterContractOver_Code() As GBasic.GBString
        Get
            PaylaterContractOver_Code = mvarPaylaterContractOver_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_Code = Value
        End Set
    End Property

    Property PaylaterContractOver_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractOver_CompanyCode = mvarPaylaterContractOver_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_CompanyCode = Value
        End Set
    End Property

    Property PaylaterContractOver_Type() As GDeclaration.ETicketPaylaterContractType
        Get
            PaylaterContractOver_Type = mvarPaylaterContractOver_Type
        End Get
        Set(ByVal Value As GDeclaration.ETicketPaylaterContractType)
            mvarPaylaterContractOver_Type = Value
        End Set
    End Property

    Property PaylaterContractRefund_Code() As GBasic.GBString
        Get
            PaylaterContractRefund_Code = mvarPaylaterContractRefund_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_Code = Value
        End Set
    End Property

    Property PaylaterContractRefund_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractRefund_CompanyCode = mvarPaylaterContractRefund_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_CompanyCode = Value
        End Set
    End Property

    Property PaylaterContractRefund_Type() As GDeclaration.ETicketPaylaterContractType
        Get
            PaylaterContractRefund_Type = mvarPaylaterContractRefund_Type
        End Get
        Set(ByVal Value As GDeclaration.ETicketPaylaterContractType)
            mvarPaylaterContractRefund_Type = Value
        End Set
    End Property

    Public Property DuplicatePrintingFormat_Code() As GBasic.GBString
        Get
            DuplicatePrintingFormat_Code = mvarDuplicatePrintingFormat_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_Code = Value
        End Set
    End Property

    Public Property DuplicatePrintingFormat_CompanyCode() As GBasic.GBString
        Get
            DuplicatePrintingFormat_CompanyCode = mvarDuplicatePrintingFormat_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarDuplicatePrintingFormat_CompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Runs ValidateAddNew first. When a mandatory field is missing, the error is already
    ''' registered and False returns without touching the store. Otherwise the result of
    ''' MTicket.AddNewParamTicket is returned as is.
    ''' </summary>
    Function AddNew(ByVal GCommit As Boolean) As Boolean
        Dim bRes As Boolean

        bRes = ValidateAddNew()
        If bRes Then
            bRes = GGlobal.MTicket.AddNewParamTicket(Me, GCommit)
        End If

        AddNew = bRes
    End Function

    ''' <summary>
    ''' Bracketed because Delete is a Visual Basic keyword. ValidateDelete always returns True, so
    ''' the result depends entirely on MTicket.DeleteParamTicket.
    ''' </summary>
    Function [Delete](ByVal GCommit As Boolean) As Boolean
        Dim bRes As Boolean

        bRes = ValidateDelete()
        If bRes Then
            bRes = GGlobal.MTicket.DeleteParamTicket(Me, GCommit)
        End If

        [Delete] = bRes

    End Function

    ''' <summary>
    ''' Uses the same Mandatory rules as AddNew. A failed check returns False and the stored record
    ''' is left unchanged by this call.
    ''' </summary>
    Function Update(ByVal GCommit As Boolean) As Boolean
        Dim bRes As Boolean


        bRes = ValidateUpdate()

        If bRes Then
            bRes = GGlobal.MTicket.UpdateParamTicket(Me, GCommit)
        End If

        Update = bRes

    End Function

    ''' <summary>
    ''' Shared, so no instance is needed. The collection comes back exactly as
    ''' MTicket.FindParamTicketByExternalRef returns it.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GParamTicket)
        Return GGlobal.MTicket.FindParamTicketByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' Shared counterpart that searches by a product's external reference rather than the ticket's
    ''' own; the result is returned unchanged.
    ''' </summary>
    Public Shared Function FindByProductExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GParamTicket)
        Return GGlobal.MTicket.FindParamTicketByProductExternalRef(ExternalRef)
    End Function


    ''' <summary>
    ''' Passes this record first and CopyParamTicket second. Neither object is validated here before
    ''' the call.
    ''' </summary>
    Public Function CopyLinkTickets(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        CopyLinkTickets = GGlobal.MTicket.CopyLinkTickets(Me, CopyParamTicket, GCommit)

    End Function


    ''' <summary>
    ''' Forwards straight to MTicket with this record; no key check is done first.
    ''' </summary>
    Public Function DeleteAllMoreInfos(ByVal GCommit As Boolean) As Boolean

        DeleteAllMoreInfos = GGlobal.MTicket.DeleteAllMoreInfos(Me, GCommit)

    End Function

    ''' <summary>
    ''' Forwards straight to MTicket with this record; no key check is done first.
    ''' </summary>
    Public Function DeleteAllLinkTickets(ByVal GCommit As Boolean) As Boolean

        DeleteAllLinkTickets = GGlobal.MTicket.DeleteAllLinkTickets(Me, GCommit)

    End Function

    ''' <summary>
    ''' Same argument order as CopyLinkTickets: this record first, then the record named by
    ''' CopyParamTicket.
    ''' </summary>
    Public Function CopyMoreInfos(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        CopyMoreInfos = GGlobal.MTicket.CopyMoreInfos(Me, CopyParamTicket, GCommit)

    End Function

    ''' <summary>
    ''' Acts as an existence check first. It looks up the ticket from the price group pair, this
    ''' record's CompanyCode, Ticket_Code and Ticket_MinUnit. When the lookup returns False, this
    ''' function returns False and no link is made. Otherwise MTicket.LinkTicket receives every
    ''' argument in order and its result is returned.
    ''' </summary>
    Public Function LinkTicket(ByVal ticketKey As GTicketCodeUsage, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean _
                               , ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean _
                               , ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        Dim bRes As Boolean
        Dim LTicket As GTicket

        ' A fresh GTicket receives the lookup output on each call; only the lookup's True/False
        ' result decides what happens next.
        LTicket = New GTicket
        bRes = GGlobal.MTicket.FindTicket(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, mvarCompanyCode, mvarTicket_Code, mvarTicket_MinUnit, LTicket)

        If (bRes) Then
            bRes = GGlobal.MTicket.LinkTicket(Me, ticketKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If

        LinkTicket = bRes

    End Function

    ''' <summary>
    ''' Runs the same ticket existence check as LinkTicket, filling its own fresh GTicket. The
    ''' LTicket parameter is the linked ticket and is passed through to MTicket.UpdateLinkTicket
    ''' unchanged.
    ''' </summary>
    Public Function UpdateLinkTicket(ByVal LTicket As GTicket, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean _
                               , ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean _
                               , ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim bRes As Boolean
        Dim tTicket As GTicket

        tTicket = New GTicket
        bRes = GGlobal.MTicket.FindTicket(mvarPriceGroup_CompanyCode, mvarPriceGroup_Code, mvarCompanyCode, mvarTicket_Code, mvarTicket_MinUnit, tTicket)

        If (bRes) Then
            bRes = GGlobal.MTicket.UpdateLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If

        UpdateLinkTicket = bRes

    End Function

    ''' <summary>
    ''' Unlike LinkTicket, no ticket lookup precedes the call.
    ''' </summary>
    Public Function UnLinkTicket(ByVal ticketKey As GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean

        UnLinkTicket = GGlobal.MTicket.UnLinkTicket(Me, ticketKey, GCommit)
    End Function

    ''' <summary>
    ''' Forwards every argument in its original order to MTicket.LinkMoreInfo, together with this
    ''' record.
    ''' </summary>
    Function LinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany _
                          , ByVal Store As GBasic.GBBoolean _
                          , ByVal Obligatory As GBasic.GBBoolean _
                          , ByVal StartDate As GBasic.GBDate _
                          , ByVal EndDate As GBasic.GBDate _
                          , ByVal Use As Short _
                          , ByVal Order As Short _
                          , ByVal ApplyForAll As GBasic.GBBoolean _
                          , ByVal GCommit As Boolean) As Boolean

        LinkMoreInfo = GGlobal.MTicket.LinkMoreInfo(Me, MoreInfoKey, Store, Obligatory, StartDate _
                                                    , EndDate, Use, Order, ApplyForAll, GCommit)

    End Function

    ''' <summary>
    ''' Takes a GMoreInfo object where LinkMoreInfo takes a key; all other arguments are forwarded
    ''' in the same order.
    ''' </summary>
    Function UpdateLinkMoreInfo(ByVal MoreInfo As GMoreInfo, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean, ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean

        UpdateLinkMoreInfo = GGlobal.MTicket.UpdateLinkMoreInfo(Me, MoreInfo, Store, Obligatory, StartDate _
                                                    , EndDate, Use, Order, ApplyForAll, GCommit)

    End Function

    ''' <summary>
    ''' Builds the ticket key and the price group key from the current property values at call time,
    ''' then asks GGlobal.MMoreInfo rather than MTicket. The ByRef arguments are handed on, so
    ''' whatever that lookup assigns reaches the caller.
    ''' </summary>
    Public Function FindLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean

        Dim ticketKey As GTicketCodeUsage
        Dim GroupKey As GBasic.GCodeAndCompany

        ' GTicketCodeUsage takes the company, then the code, then the minimum unit.
        ' GCodeAndCompany below takes the code first and the company second, so keep each order
        ' when editing.
        ticketKey = New GBasic.GTicketCodeUsage(Ticket_CompanyCode.Value, Ticket_Code.Value, Ticket_MinUnit)
        GroupKey = New GBasic.GCodeAndCompany(PriceGroup_Code.Value, PriceGroup_CompanyCode.Value)

        FindLinkMoreInfo = GGlobal.MMoreInfo.FindTicketLinkMoreInfo(GroupKey, ticketKey, MoreInfoKey, MoreInfo _
                                                                    , Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)

    End Function

    ''' <summary>
    ''' Builds the same pair of keys as FindLinkMoreInfo and passes LinkKey as the linked ticket.
    ''' The ByRef outputs, including Quantity, come back through MTicket.FindLinkTicket.
    ''' </summary>
    Public Function FindLinkTicket(ByVal LinkKey As GBasic.GTicketCodeUsage, ByRef LinkTicketType As GDeclaration.ELinkTicketType _
                              , ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean _
                              , ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short _
                              , ByRef MoreInfoLink As GBasic.GBBoolean _
                              , ByRef SupportUsed As GBasic.GBBoolean) As Boolean

        Dim ticketKey As GBasic.GTicketCodeUsage
        Dim GroupKey As GBasic.GCodeAndCompany

        ticketKey = New GBasic.GTicketCodeUsage(Ticket_CompanyCode.Value, Ticket_Code.Value, Ticket_MinUnit)
        GroupKey = New GBasic.GCodeAndCompany(PriceGroup_Code.Value, PriceGroup_CompanyCode.Value)

        FindLinkTicket = GGlobal.MTicket.FindLinkTicket(GroupKey, ticketKey, LinkKey, LinkTicketType, OnePrinting _
                                                        , FreeLink, QuantityDeducted, Quantity, MoreInfoLink _
                                                        , SupportUsed)

    End Function


    ''' <summary>
    ''' Forwards straight to MTicket with this record; no key check is done first.
    ''' </summary>
    Public Function UnLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal GCommit As Boolean) As Boolean

        UnLinkMoreInfo = GGlobal.MTicket.UnLinkMoreInfo(Me, MoreInfoKey, GCommit)

    End Function

    ''' <summary>
    ''' PFType is passed on, so the removal can be limited to one printing-format type.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal PFType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean

        DeleteAllPrintingFormats = GGlobal.MTicket.DeleteAllPrintingFormats(Me, PFType, GCommit)

    End Function

    ''' <summary>
    ''' Passes this record first and CopyParamTicket second, as the other Copy methods do.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        CopyPrintingFormats = GGlobal.MTicket.CopyPrintingFormats(Me, CopyParamTicket, GCommit)

    End Function


    ''' <summary>
    ''' Links one printing format identified by its type, company and code.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString _
                                  , ByVal PFCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        LinkPrintingFormat = GGlobal.MTicket.LinkPrintingFormat(Me, PFType, PFCompanyCode, PFCode, GCommit)

    End Function

    ''' <summary>
    ''' Returns MTicket's True/False answer for whether this format link exists; it has no GCommit
    ''' flag.
    ''' </summary>
    Public Function FindLinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString _
                                 , ByVal PFCode As GBasic.GBString) As Boolean

        FindLinkPrintingFormat = GGlobal.MTicket.FindLinkPrintingFormat(Me, PFType, PFCompanyCode, PFCode)

    End Function

    ''' <summary>
    ''' SupportType is passed on, so the removal can be limited to one kind of support.
    ''' </summary>
    Public Function DeleteAllSupports(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal GCommit As Boolean) As Boolean

        DeleteAllSupports = GGlobal.MTicket.DeleteAllSupports(Me, SupportType, GCommit)

    End Function


    ''' <summary>
    ''' Passes this record first and CopyParamTicket second, as the other Copy methods do.
    ''' </summary>
    Public Function CopySupports(ByVal CopyParamTicket As GParamTicket, ByVal GCommit As Boolean) As Boolean

        CopySupports = GGlobal.MTicket.CopySupports(Me, CopyParamTicket, GCommit)

    End Function


    ''' <summary>
    ''' Links one support identified by its type, company and code.
    ''' </summary>
    Public Function LinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString _
                                  , ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean

        LinkSupport = GGlobal.MTicket.LinkSupport(Me, SupportType, SupportCompanyCode, SupportCode, GCommit)

    End Function

    ''' <summary>
    ''' Supports is ByRef and handed to MTicket, so the caller's list variable may be filled or
    ''' replaced there.
    ''' </summary>
    Public Function FindAllSupports(ByVal SupportType As GDeclaration.ETicketSupportType, ByRef Supports As List(Of GSupport)) As Boolean

        FindAllSupports = GGlobal.MTicket.FindAllSupports(Me, SupportType, Supports)

    End Function

    ''' <summary>
    ''' Returns MTicket's True/False answer for whether this support link exists; it has no GCommit
    ''' flag.
    ''' </summary>
    Public Function FindLinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString _
                                  , ByVal SupportCode As GBasic.GBString) As Boolean

        FindLinkSupport = GGlobal.MTicket.FindLinkSupport(Me, SupportType, SupportCompanyCode, SupportCode)

    End Function

#Region " Validate for Create, Update, Delete or Add methods "

    ''' <summary>
    ''' Shares Mandatory with ValidateUpdate, so adding a required field there affects both creation
    ''' and update.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()

    End Function
    ''' <summary>
    ''' Always True: deletion has no precondition here.
    ''' </summary>
    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

    End Function
    Private Function ValidateUpdate() As Boolean

        ValidateUpdate = Mandatory()

    End Function

    ''' <summary>
    ''' Checks run in this order: company code, price group pair, price mode, ticket pair. The enum
    ''' values follow a different order. Each check after the first also needs bRes to still be
    ''' True, so only the first failure is registered. For example, with CompanyCode and Ticket_Code
    ''' both empty, only EMandatoryCompanyCode (0) is reported and False is returned. Every error is
    ''' raised at EInfo level with "GTicket" and "Mandatory" as its source labels.
    ''' </summary>
    Private Function Mandatory() As Boolean

        Dim bRes As Boolean

        bRes = True

        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGParamTicket, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.EInfo, "GTicket", "Mandatory")
            bRes = False
        End If
        ' Either half being empty fails the check. For example, code "A" with an empty company
        ' code still fails.
        If bRes And (mvarPriceGroup_Code.Value = "" Or mvarPriceGroup_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGParamTicket, Error_Renamed.EMandatoryPriceGroupCode, GBasic.GDeclaration.EErrorLevel.EInfo, "GTicket", "Mandatory")
            bRes = False
        End If
        If bRes And mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGParamTicket, Error_Renamed.EMandatoryPriceMode, GBasic.GDeclaration.EErrorLevel.EInfo, "GTicket", "Mandatory")
            bRes = False
        End If
        ' Checked last, so a missing ticket key is reported only when company, price group and
        ' price mode have all passed.
        If bRes And (mvarTicket_Code.Value = "" Or mvarTicket_CompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, GDeclaration.EGDDomain.EGDDGParamTicket, Error_Renamed.EMandatoryTicketCode, GBasic.GDeclaration.EErrorLevel.EInfo, "GTicket", "Mandatory")
            bRes = False
        End If
        Mandatory = bRes

    End Function

#End Region

    ''' <summary>
    ''' Called only from New. It assigns the starting value of most fields. Fields it skips keep
    ''' whatever their declaration or type default gives, such as 0 for Ticket_MinUnit.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""

        mvarPriceGroup_CompanyCode.Value = ""
        mvarPriceGroup_Code.Value = ""
        mvarTicket_CompanyCode.Value = ""
        mvarTicket_Code.Value = ""
        mvarValidityDateType = GDeclaration.EValidityDateMode.EVDMNone
        mvarDurationUnit = GDeclaration.ERefUnit.ERUNone
        mvarWithoutUsage.Value = False
        mvarEndSeason.Value = False
        mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        mvarTax_CompanyCode.Value = ""
        mvarTaxCode.Value = ""
        ' Marks a newly built object with the created record status.
        mvarStatus = GDeclaration.ERecordStatus.ERSCreated
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarSupport_CompanyCode.Value = ""
        mvarSupport_Code.Value = ""
        ' Printable, OnePrinting, DefaultPrice and ProrataPrice default to True; Duplicate is set
        ' False.
        mvarPrintable.Value = True
        mvarOnePrinting.Value = True
        mvarDuplicate.Value = False
        mvarDefaultPrice.Value = True
        mvarProrataPrice.Value = True

        mvarDiscount.Value = False

        ' Valid starts True, so a new parameter record is usable unless a caller clears it.
        mvarValid.Value = True
        mvarVariableSupport.Value = False
        mvarCalendar_Type.Value = 0
        mvarValidityDate.SetDateNull()
        mvarCRetraining.Value = False
        mvarCDuplicate.Value = False
        mvarCSupport_CompanyCode.Value = ""
        mvarCSupport_Code.Value = ""
        mvarCVariableSupport.Value = False
        mvarCRetrainingType = GDeclaration.ERetrainingType.ERTTicket
        mvarSaleValidityRule = GDeclaration.ESaleValidityRule.ESVRStart
        mvarReloadGroupTicket_CompanyCode.Value = ""
        mvarReloadGroupTicket_Code.Value = ""

        mvarPermissionType = GDeclaration.ETicketPermissionType.ETPTNone
        mvarPermissionNumberOfUnits.Value = 0
        mvarPaylaterContractOver_Code.Value = ""
        mvarPaylaterContractOver_CompanyCode.Value = ""
        mvarPaylaterContractOver_Type = GDeclaration.ETicketPaylaterContractType.ETPCTNone
        mvarPaylaterContractRefund_Code.Value = ""
        mvarPaylaterContractRefund_CompanyCode.Value = ""
        mvarPaylaterContractRefund_Type = GDeclaration.ETicketPaylaterContractType.ETPCTNone

        mvarB2CRequired.Value = False
        mvarDepositAllowed.Value = False
        mvarLinkedCancelable.Value = False
        ' TomorrowSaleAllowed is the only flag in this final group that starts True.
        mvarTomorrowSaleAllowed.Value = True
        mvarDepositRequired.Value = False
    End Sub

    ''' <summary>
    ''' Calls the base constructor before the initializer, so every default is in place before the
    ''' object is returned to the caller.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

End Class
