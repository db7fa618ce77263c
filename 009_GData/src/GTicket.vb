' Models a sellable ticket product keyed by company code, code and minimum unit, and keeps its
' settings in GBasic wrapper objects behind properties. AddNew and Update validate locally,
' reporting through GGlobal.GDI.Error, before GGlobal.MTicket stores the object. Most link,
' support, printing-format and extra-info operations first find this ticket's parameter record in
' GGlobal.GDI.ReservedPriceGroup under its own company, then delegate; InPG variants try a
' caller's price group first and fall back to that reserved group. Shared members build selection
' lists from the Ticket table and resolve labels with language fallbacks.
Option Strict Off
Option Explicit On

''' <summary>
''' The Serializable attribute makes binary serialization take in every private field declared
''' below. Adding or removing a field therefore changes the serialized shape of a ticket.
''' </summary>
<Serializable()> Public Class GTicket
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGTicket

    ''' <summary>
    ''' These values are passed as the error number to GGlobal.GDI.Error.Init. Explicit assignments
    ''' leave gaps: the first seven members are 0 to 6, EValidateMinMaxUnit is 9, EValidateOverlap
    ''' 10, EValidateMinMaxUnitEq 19, the three link-package errors 20 to 22 and EValidateSale 23. A
    ''' member inserted without a value renumbers the implicit members after it, up to the next
    ''' explicit one.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryLabel
        EMandatoryType
        EMandatoryPriceMode
        EMandatoryProductTypeCode
        EMandatoryCustomerTypeCode
        EMandatoryUnitCode
        EValidateMinMaxUnit = 9
        EValidateOverlap
        EValidateMinMaxUnitEq = 19
        EValidateLinkPackage1
        EValidateLinkPackage2
        EValidateLinkPackage3
        EValidateSale
    End Enum

    ''' <summary>
    ''' Part of the ticket key in every parameter lookup. It also names the company whose reserved
    ''' price group is searched when no caller price group applies. Mandatory rejects it when empty.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString    'local copy
    'CodeLength-1 char + 1 char to differenciate this prod (by min unit)
    'soon, code will be the only identifier and dimention of this prod
    'It will have the length of Prod code ( > 2 )
    Private mvarCode As New GBasic.GBString		'local copy
    'could be unused
    Private mvarMinUnit As Short
    ''' <summary>
    ''' Upper end of the unit range. The list builders emit one entry per unit from MinUnit to
    ''' MaxUnit, and ToString shows the range when the two ends differ.
    ''' </summary>
    Private mvarMaxUnit As Short		'local copy
    ''' <summary>
    ''' Drives validation. ETTNone fails Mandatory, ETTSimpleTicket triggers the overlap count, and
    ''' ETTPackage forces a 1..1 range and is the only type LinkPackage accepts as the owner.
    ''' </summary>
    Private mvarTType As GBasic.GDeclaration.ETicketType		'local copy
    Private mvarLabel As New GBasic.GBString		'local copy
    Private mvarValidityDateType As GDeclaration.EValidityDateMode	'local copy
    Private mvarDuration As New GBasic.GBDouble	'local copy
    Private mvarDurationUnit As GDeclaration.ERefUnit		'local copy
    Private mvarWithoutUsage As New GBasic.GBBoolean		'local copy
    Private mvarValidityDate As New GBasic.GBDate	'local copy
    Private mvarEndSeason As New GBasic.GBBoolean 'local copy
    Private mvarPrintable As New GBasic.GBBoolean	'local copy
    Private mvarOnePrinting As New GBasic.GBBoolean	'local copy
    Private mvarDuplicate As New GBasic.GBBoolean	'local copy
    Private mvarPriceMode As GDeclaration.ETicketPriceMode	'local copy
    Private mvarTax_CompanyCode As New GBasic.GBString	 	'local copy
    Private mvarTaxCode As New GBasic.GBString		    'local copy
    Private mvarDefaultPrice As New GBasic.GBBoolean	'local copy
    Private mvarProrataPrice As New GBasic.GBBoolean	'local copy
    Private mvarDiscount As New GBasic.GBBoolean		'local copy
    ''' <summary>
    ''' ValidateSale refuses any date while this is False, without raising an error.
    ''' </summary>
    Private mvarValid As New GBasic.GBBoolean		'local copy
    Private mvarVariableSupport As New GBasic.GBBoolean	'local copy
    ''' <summary>
    ''' Set to 1 by the initializer and otherwise only passed through the Status property.
    ''' </summary>
    Private mvarStatus As Byte			'local copy
    ''' <summary>
    ''' Both insert and update dates are stamped with Now at construction. Only the update date is
    ''' refreshed later, by a successful ValidateUpdate.
    ''' </summary>
    Private mvarInsertDate As New GBasic.GBDate	'local copy
    Private mvarUpdateDate As New GBasic.GBDate	'local copy
    Private mvarProductType_Code As New GBasic.GBString	 	'local copy
    Private mvarCustomerType_Code As New GBasic.GBString	 	'local copy
    Private mvarUnit_Code As New GBasic.GBString
    Private mvarProductType_CompanyCode As New GBasic.GBString
    Private mvarCustomerType_CompanyCode As New GBasic.GBString
    Private mvarUnit_CompanyCode As New GBasic.GBString
    Private mvarCalendar_CompanyCode As New GBasic.GBString
    ''' <summary>
    ''' A non-empty calendar code makes ValidateSale check the sale date against a period type. An
    ''' empty one skips that check.
    ''' </summary>
    Private mvarCalendar_Code As New GBasic.GBString		'local copy
    Private mvarCalendar_Type As New GBasic.GBEnum		'local copy
    ''' <summary>
    ''' Stored as Integer while the property exposes ESaleValidityRule. Option Strict Off lets the
    ''' conversion happen implicitly in both directions.
    ''' </summary>
    Private mvarSaleValidityRule As Integer		'local copy
    Private mvarSupport_CompanyCode As New GBasic.GBString
    Private mvarSupport_Code As New GBasic.GBString
    Private mvarRefundTicket_CompanyCode As New GBasic.GBString
    Private mvarRefundTicket_Code As New GBasic.GBString
    Private mvarRefundTicket_MinUnit As New GBasic.GBInteger	'local copy
    Private mvarCRetraining As New GBasic.GBBoolean
    Private mvarCRetrainingType As GDeclaration.ERetrainingType
    Private mvarCDuplicate As New GBasic.GBBoolean
    Private mvarCSupport_CompanyCode As New GBasic.GBString
    Private mvarCSupport_Code As New GBasic.GBString
    Private mvarCVariableSupport As New GBasic.GBBoolean
    Private mvarReloadGroupTicket_CompanyCode As New GBasic.GBString
    Private mvarReloadGroupTicket_Code As New GBasic.GBString
    Private mvarPermissionType As GDeclaration.ETicketPermissionType
    Private mvarPermissionNumberOfUnits As New GBasic.GBLong
    Private mvarPaylaterContractOver_CompanyCode As New GBasic.GBString			'copie locale
    Private mvarPaylaterContractOver_Code As New GBasic.GBString			'copie locale
    Private mvarPaylaterContractOver_Type As GDeclaration.ETicketPaylaterContractType			'copie locale
    Private mvarPaylaterContractRefund_CompanyCode As New GBasic.GBString			'copie locale
    Private mvarPaylaterContractRefund_Code As New GBasic.GBString			'copie locale
    Private mvarPaylaterContractRefund_Type As GDeclaration.ETicketPaylaterContractType			'copie locale
    Private mvarDuplicatePrintingFormat_Code As New GBasic.GBString
    Private mvarDuplicatePrintingFormat_CompanyCode As New GBasic.GBString
    Private mvarDepositAllowed As New GBasic.GBBoolean		'local copy
    Private mvarB2CRequired As New GBasic.GBBoolean			'local copy
    Private mvarExternalRef As New GBasic.GBString    'local copy
    Private mvarLinkedCancelable As New GBasic.GBBoolean		'local copy
    Private mvarTomorrowSaleAllowed As New GBasic.GBBoolean		'local copy
    Private mvarDepositRequired As New GBasic.GBBoolean		'local copy
    ''' <summary>
    ''' A plain Long that the initializer does not touch, so it starts at the language default of 0.
    ''' </summary>
    Private mvarSortOrder As Long
    Private mvarUsedForStock As New GBasic.GBBoolean		'local copy


    ''' <summary>
    ''' ValidateAddNew may write a generated code into mvarCode before the storage call. The object
    ''' keeps that code even when a later validation step or AddNewTicket fails. GCommit is passed
    ''' by reference straight through to MTicket.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = ValidateAddNew()
        If AddNew Then
            AddNew = GGlobal.MTicket.AddNewTicket(Me, GCommit)
        End If
    End Function
    ''' <summary>
    ''' Returns Nothing only when GParamTicket.FindByExternalRef does; otherwise it returns a
    ''' collection, possibly empty. Each parameter record supplies its price group and ticket key to
    ''' MTicket.FindTicket. Records whose ticket is not found are skipped. Nothing removes
    ''' duplicates, so a ticket referenced from two price groups can appear twice.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GTicket)
        Dim ticketList As GBasic.GGenericCollection(Of GParamTicket) = GParamTicket.FindByExternalRef(ExternalRef)
        If ticketList Is Nothing Then Return Nothing

        Dim result As New GBasic.GGenericCollection(Of GTicket)
        For Each pt As GParamTicket In ticketList
            ' A new GTicket per record keeps the collected tickets from sharing state. Its
            ' constructor defaults stand until FindTicket fills it.
            Dim ticket As New GTicket()
            If GGlobal.MTicket.FindTicket(pt.PriceGroup_CompanyCode, pt.PriceGroup_Code, pt.Ticket_CompanyCode, pt.Ticket_Code, pt.Ticket_MinUnit, ticket) Then
                result.Add(ticket)
            End If
        Next pt
        Return result
    End Function

    ''' <summary>
    ''' Same flow as FindByExternalRef, but the parameter records are chosen by the product-level
    ''' external reference.
    ''' </summary>
    Public Shared Function FindByProductExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GTicket)
        Dim ticketList As GBasic.GGenericCollection(Of GParamTicket) = GParamTicket.FindByProductExternalRef(ExternalRef)
        If ticketList Is Nothing Then Return Nothing

        Dim result As New GBasic.GGenericCollection(Of GTicket)
        For Each pt As GParamTicket In ticketList
            Dim ticket As New GTicket()
            If GGlobal.MTicket.FindTicket(pt.PriceGroup_CompanyCode, pt.PriceGroup_Code, pt.Ticket_CompanyCode, pt.Ticket_Code, pt.Ticket_MinUnit, ticket) Then
                result.Add(ticket)
            End If
        Next pt
        Return result
    End Function


    ''' <summary>
    ''' Kept for old callers. It always includes company suppliers by passing True.
    ''' </summary>
    <Obsolete()> Public Function FindFirst(ByVal CompanyCode As GBasic.GBString) As Boolean
        FindFirst = GGlobal.GDI.FindFirstTicket(CompanyCode, True, Me)
    End Function
    Public Function FindFirst(ByVal CompanyCode As GBasic.GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.GDI.FindFirstTicket(CompanyCode, WithCompanySuppliers, Me)
    End Function
    ''' <summary>
    ''' The GCompany overload goes through GGlobal.MTicket, while the string overloads go through
    ''' GGlobal.GDI.
    ''' </summary>
    Public Function FindFirst(ByVal Company As GCompany, ByVal WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.MTicket.FindFirstTicket(Company, WithCompanySuppliers, Me)
    End Function

    ''' <summary>
    ''' Continues the enumeration opened by a FindFirst overload. Me is passed as the record to
    ''' fill, the same object FindFirst used.
    ''' </summary>
    Public Function FindNext() As Boolean
        FindNext = GGlobal.MTicket.FindNextTicket(Me)
    End Function
    ''' <summary>
    ''' ValidateDelete always returns True, so the result comes from DeleteTicket alone. All and
    ''' GCommit are forwarded unchanged.
    ''' </summary>
    Public Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
        Delete = ValidateDelete()
        If Delete Then
            Delete = GGlobal.MTicket.DeleteTicket(Me, All, GCommit)
        End If
    End Function
    Public Function ControlLink(ByRef Codes As Collection) As Boolean
        ControlLink = GGlobal.MTicket.ControlLink(Me, Codes)
    End Function
    ''' <summary>
    ''' Works on this ticket's parameter record in the reserved price group. If that record does not
    ''' exist the result is False and nothing is deleted. DeleteAllLinkTicketsForTicket hands over
    ''' the ticket itself instead.
    ''' </summary>
    Public Function DeleteAllLinkTickets(ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim LinkTicket As GParamTicket
        LinkTicket = New GParamTicket

        ' FindParamTicket takes the price-group company, the price-group code, then the ticket's
        ' company, code and minimum unit, and fills the last argument. Here the ticket's own
        ' company doubles as the price-group company, which selects that company's reserved group.
        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, LinkTicket)
        If Res Then
            Res = GGlobal.MTicket.DeleteAllLinkTickets(LinkTicket, GCommit)
        End If

        DeleteAllLinkTickets = Res
    End Function
    ''' <summary>
    ''' No parameter lookup here; MTicket receives the ticket itself.
    ''' </summary>
    Public Function DeleteAllLinkTicketsForTicket(ByVal GCommit As Boolean) As Boolean
        DeleteAllLinkTicketsForTicket = GGlobal.MTicket.DeleteAllLTForTicket(Me, GCommit)
    End Function
    ''' <summary>
    ''' Same reserved-group lookup as DeleteAllLinkTickets, applied to extra-info links. A missing
    ''' parameter record gives False.
    ''' </summary>
    Public Function DeleteAllMoreInfos(ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim ParamTicket As GParamTicket
        ParamTicket = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            Res = GGlobal.MTicket.DeleteAllMoreInfos(ParamTicket, GCommit)
        End If

        DeleteAllMoreInfos = Res
    End Function
    ''' <summary>
    ''' Like DeleteAllLinkTicketsForTicket, this passes Me directly with no parameter lookup.
    ''' </summary>
    Public Function DeleteAllMIForTicket(ByVal Gcommit As Boolean) As Boolean
        DeleteAllMIForTicket = GGlobal.MTicket.DeleteAllMIForTicket(Me, Gcommit)
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            Update = GGlobal.MTicket.UpdateTicket(Me, GCommit)
        End If
    End Function
    ''' <summary>
    ''' Needs the reserved-group parameter record of both CopyTicket and Me, each under its own
    ''' company. If either lookup fails, nothing is copied and False is returned. Me's record is
    ''' passed first and CopyTicket's second.
    ''' </summary>
    Public Function CopyMoreInfos(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim CopyParamTicket As GParamTicket
        Dim CopyFromParamTicket As GParamTicket
        Dim Res As Boolean

        CopyParamTicket = New GParamTicket
        CopyFromParamTicket = New GParamTicket

        ' CopyTicket's own company selects both the price-group company and the ticket company for
        ' its lookup.
        Res = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, CopyParamTicket)
        If Res Then
            Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, CopyFromParamTicket)
        End If

        If Res Then
            ' Reached only when both lookups succeeded, so both GParamTicket objects are filled.
            Res = GGlobal.MTicket.CopyMoreInfos(CopyFromParamTicket, CopyParamTicket, GCommit)
        End If

        CopyMoreInfos = Res
    End Function
    ''' <summary>
    ''' Same two-lookup pattern as CopyMoreInfos, applied to link tickets. Me's record goes first
    ''' and CopyTicket's second.
    ''' </summary>
    Public Function CopyLinkTickets(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim CopyParamTicket As GParamTicket
        Dim CopyFromParamTicket As GParamTicket
        Dim Res As Boolean

        CopyParamTicket = New GParamTicket
        CopyFromParamTicket = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, CopyParamTicket)
        If Res Then
            Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, CopyFromParamTicket)
        End If

        If Res Then
            Res = GGlobal.MTicket.CopyLinkTickets(CopyFromParamTicket, CopyParamTicket, GCommit)
        End If

        CopyLinkTickets = Res
    End Function
    ''' <summary>
    ''' The ResultOK chain is a series of guarded steps. The link is created only when this ticket
    ''' has a parameter record in its company's reserved price group, and all flags and the quantity
    ''' are forwarded unchanged.
    ''' </summary>
    Public Function LinkTicket(ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim ParamTicket As GParamTicket

        ParamTicket = New GParamTicket
        ResultOK = True

        If ResultOK Then
            ResultOK = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        End If

        If ResultOK Then
            ResultOK = GGlobal.MTicket.LinkTicket(ParamTicket, ticketKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If

        LinkTicket = ResultOK
    End Function
    ''' <summary>
    ''' ValidateLinkPackage must pass first. It requires Me to be a package and Ticket a simple
    ''' ticket of the same company. Its errors are already reported when it returns False.
    ''' </summary>
    Public Function LinkPackage(ByRef Ticket As GTicket, ByRef WithLink As GBasic.GBBoolean, ByRef RateTax As GBasic.GBDouble, ByRef Quantity As Short, ByRef Use As Short, ByRef GCommit As Boolean) As Boolean
        LinkPackage = ValidateLinkPackage(Ticket)
        If LinkPackage Then
            LinkPackage = GGlobal.MTicket.LinkPackage(Me, Ticket, WithLink, RateTax, Quantity, Use, GCommit)
        End If
    End Function
    ''' <summary>
    ''' Delegates the package-consistency check entirely to MTicket.
    ''' </summary>
    Public Function ValidLinkPackage() As Boolean
        ValidLinkPackage = GGlobal.MTicket.ValidLinkPackage(Me)
    End Function
    ''' <summary>
    ''' Finds the same reserved-group parameter record as LinkTicket and updates the existing link
    ''' to LTicket with the given flags.
    ''' </summary>
    Public Function UpdateLinkTicket(ByVal LTicket As GTicket, ByVal LinkTicketType As GDeclaration.ELinkTicketType, ByVal OnePrinting As GBasic.GBBoolean, ByVal FreeLink As GBasic.GBBoolean, ByVal QuantityDeducted As GBasic.GBBoolean, ByVal Quantity As Short, ByVal MoreInfoLink As GBasic.GBBoolean, ByVal SupportUsed As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim ParamTicket As GParamTicket

        ParamTicket = New GParamTicket
        ResultOK = True

        If ResultOK Then
            ResultOK = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        End If

        If ResultOK Then
            ResultOK = GGlobal.MTicket.UpdateLinkTicket(ParamTicket, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed, GCommit)
        End If

        UpdateLinkTicket = ResultOK
    End Function
    ''' <summary>
    ''' Unlike LinkPackage, this runs no local type or company check before delegating.
    ''' </summary>
    Public Function UpdateLinkPackage(ByRef Ticket As GTicket, ByRef WithLink As GBasic.GBBoolean, ByRef RateTax As GBasic.GBDouble, ByRef Quantity As Short, ByRef Use As Short, ByRef GCommit As Boolean) As Boolean
        UpdateLinkPackage = GGlobal.MTicket.UpdateLinkPackage(Me, Ticket, WithLink, RateTax, Quantity, Use, GCommit)
    End Function
    ''' <summary>
    ''' Removes the link identified by ticketKey from this ticket's reserved-group record. A missing
    ''' record gives False.
    ''' </summary>
    Public Function UnLinkTicket(ByVal ticketKey As GBasic.GTicketCodeUsage, ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim ParamTicket As GParamTicket
        ParamTicket = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            Res = GGlobal.MTicket.UnLinkTicket(ParamTicket, ticketKey, GCommit)
        End If
        UnLinkTicket = Res
    End Function
    ''' <summary>
    ''' Passes both tickets straight to MTicket with no local validation.
    ''' </summary>
    Public Function UnLinkPackage(ByRef Ticket As GTicket, ByRef GCommit As Boolean) As Boolean
        UnLinkPackage = GGlobal.MTicket.UnLinkPackage(Me, Ticket, GCommit)
    End Function
    Public Function CopyLinkPackages(ByRef CopyPackage As GTicket, ByRef GCommit As Boolean) As Boolean
        CopyLinkPackages = GGlobal.MTicket.CopyLinkPackages(Me, CopyPackage, GCommit)
    End Function
    ''' <summary>
    ''' Always enumerates links in the reserved price group of this ticket's company. The link data
    ''' comes back through the ByRef arguments. Call it before FindNextLinkTicket.
    ''' </summary>
    Public Function FindFirstLinkTicket(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindFirstLinkTicket = GGlobal.MTicket.FindFirstLinkTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function

    ''' <summary>
    ''' Continues an enumeration started by FindFirstLinkTicket or FindFirstLinkTicketInPG. Only Me
    ''' and the output holders are passed, so the price group chosen by the first call is not
    ''' restated.
    ''' </summary>
    Public Function FindNextLinkTicket(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindNextLinkTicket = GGlobal.MTicket.FindNextLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function

    'get all the link tickets linked to the current ticket in the givent price group
    Public Function FindAllLinkTicketsInPG(ByVal priceGroup As GPriceGroup) As GLinkTicket()
        ' Declared outside the loop because it is a Short. Its value is copied into each
        ' GLinkTicket, so reusing it is harmless.
        Dim Quantity As Short
        Dim firstDone As Boolean
        Dim ret As Boolean
        Dim Result As New List(Of GLinkTicket)

        ' The first pass calls FindFirstLinkTicketInPG and later passes call
        ' FindNextLinkTicketInPG, in the order the enumeration requires. The loop ends at the
        ' first False, so no links yields an empty array.
        firstDone = False
        While True
            ' New output holders on each pass keep a stored entry from being overwritten by the
            ' next fetch. The link type is reset to ELTTMandatory before every call.
            Dim LTicket As New GTicket
            Dim LinkTicketType As GDeclaration.ELinkTicketType = GDeclaration.ELinkTicketType.ELTTMandatory
            Dim OnePrinting As New GBasic.GBBoolean
            Dim FreeLink As New GBasic.GBBoolean
            Dim QuantityDeducted As New GBasic.GBBoolean
            Dim MoreInfoLink As New GBasic.GBBoolean
            Dim SupportUsed As New GBasic.GBBoolean
            If Not firstDone Then
                firstDone = True
                ret = FindFirstLinkTicketInPG(priceGroup, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
            Else
                ret = FindNextLinkTicketInPG(LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
            End If
            If Not ret Then
                Exit While
            End If
            ' The wrapper flags are unpacked into plain values. OnePrinting becomes
            ' PrintedOnMainTicket and the quantity becomes LinkQuantity.
            Dim linkTicket As New GLinkTicket()
            With linkTicket
                .Ticket = LTicket
                .LinkTicketType = LinkTicketType
                .PrintedOnMainTicket = OnePrinting.Value
                .FreeLink = FreeLink.Value
                .QuantityDeducted = QuantityDeducted.Value
                .MoreInfoLink = MoreInfoLink.Value
                .SupportUsed = SupportUsed.Value
                .LinkQuantity = Quantity
            End With
            Result.Add(linkTicket)
        End While

        Return Result.ToArray()
    End Function
    ''' <summary>
    ''' The parameter lookup only tests whether this ticket exists in PriceGroup; the filled
    ''' ParamTicket is not used afterwards. When it exists, links are enumerated in that group.
    ''' Otherwise they come from the reserved group of the ticket's own company.
    ''' </summary>
    Public Function FindFirstLinkTicketInPG(ByRef PriceGroup As GPriceGroup, ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        Dim Res As Boolean
        Dim ParamTicket As New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            FindFirstLinkTicketInPG = GGlobal.MTicket.FindFirstLinkTicket(PriceGroup.CompanyCode, PriceGroup.Code, Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
        Else
            FindFirstLinkTicketInPG = GGlobal.MTicket.FindFirstLinkTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
        End If
    End Function
    ''' <summary>
    ''' Identical to FindNextLinkTicket. It continues whichever group the preceding first call
    ''' selected.
    ''' </summary>
    Public Function FindNextLinkTicketInPG(ByRef LTicket As GTicket, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        FindNextLinkTicketInPG = GGlobal.MTicket.FindNextLinkTicket(Me, LTicket, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function
    Public Function FindLinkTicket(ByVal LinkKey As GBasic.GTicketCodeUsage, ByRef LinkTicketType As GDeclaration.ELinkTicketType, ByRef OnePrinting As GBasic.GBBoolean, ByRef FreeLink As GBasic.GBBoolean, ByRef QuantityDeducted As GBasic.GBBoolean, ByRef Quantity As Short, ByRef MoreInfoLink As GBasic.GBBoolean, ByRef SupportUsed As GBasic.GBBoolean) As Boolean
        ' Find a specific link ticket in the default configuration
        Dim mainTicketKey As New GBasic.GTicketCodeUsage(Me.CompanyCode.Value, Me.Code.Value, Me.MinUnit)
        ' GCodeAndCompany takes the code first and the company second, the reverse of
        ' FindParamTicket's company-then-code order. Here the code is the reserved price group.
        Dim configKey As New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, Me.CompanyCode.Value)
        Return GGlobal.MTicket.FindLinkTicket(configKey, mainTicketKey, LinkKey, LinkTicketType, OnePrinting, FreeLink, QuantityDeducted, Quantity, MoreInfoLink, SupportUsed)
    End Function

    'obsolete - use LinkTicket
    'Should be deleted - Only usefull for some specfic customers in 2.230
    Public Function LinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByVal Store As GBasic.GBBoolean, ByVal Obligatory As GBasic.GBBoolean, ByVal StartDate As GBasic.GBDate, ByVal EndDate As GBasic.GBDate, ByVal Use As Short, ByVal Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByVal GCommit As Boolean) As Boolean
        ' This and the following steps use the same reserved-group lookup as LinkTicket, then
        ' attach the extra info with its dates, use, order and ApplyForAll flag.
        Dim ResultOK As Boolean
        Dim ParamTicket As GParamTicket

        ParamTicket = New GParamTicket
        ResultOK = True
        If ResultOK Then
            ResultOK = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        End If
        If ResultOK Then
            ResultOK = GGlobal.MTicket.LinkMoreInfo(ParamTicket, MoreInfoKey, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, GCommit)
        End If
        LinkMoreInfo = ResultOK
    End Function
    'obsolete - use LinkTicket
    Public Function UpdateLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByVal ApplyForAll As GBasic.GBBoolean, ByRef GCommit As Boolean) As Boolean
        ' Updates the extra-info link on this ticket's reserved-group record. Without that record
        ' nothing changes and False is returned.
        Dim Res As Boolean
        Dim ParamTicket As GParamTicket
        ParamTicket = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            Res = GGlobal.MTicket.UpdateLinkMoreInfo(ParamTicket, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll, GCommit)
        End If
        UpdateLinkMoreInfo = Res
    End Function
    ''' <summary>
    ''' Chooses the price-group key for MMoreInfo. Example: if the ticket has a record in group "X"
    ''' of company "CO", the key is ("X","CO"), code first. Otherwise the key is the reserved group
    ''' with the ticket's own company. The extra-info key is built the same way, code first.
    ''' </summary>
    Public Function FindLinkMoreInfoInPG(ByVal PriceGroup As GPriceGroup, ByVal MoreInfoCompanyCode As GBasic.GBString, ByVal MoreInfoCode As GBasic.GBString, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim ResultOK As Boolean
        Dim MoreInfoKey As GBasic.GCodeAndCompany
        Dim ticketKey As New GBasic.GTicketCodeUsage(Me.CompanyCode.Value, Me.Code.Value, Me.MinUnit)
        Dim RequestPriceGroup As GBasic.GCodeAndCompany
        Dim ParamTicket As GParamTicket
        MoreInfoKey = New GBasic.GCodeAndCompany(MoreInfoCode.Value, MoreInfoCompanyCode.Value)
        ParamTicket = New GParamTicket

        ResultOK = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If ResultOK Then
            RequestPriceGroup = New GBasic.GCodeAndCompany(PriceGroup.Code.Value, PriceGroup.CompanyCode.Value)
        Else
            RequestPriceGroup = New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, mvarCompanyCode.Value)
        End If

        FindLinkMoreInfoInPG = GGlobal.MMoreInfo.FindTicketLinkMoreInfo(RequestPriceGroup, ticketKey, MoreInfoKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function
    ''' <summary>
    ''' Always searches the reserved price group of the ticket's company, with the key built code
    ''' first.
    ''' </summary>
    Public Function FindLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim ticketKey As New GBasic.GTicketCodeUsage(Me.CompanyCode.Value, Me.Code.Value, Me.MinUnit)
        Dim priceGroupKey As New GBasic.GCodeAndCompany(GGlobal.GDI.ReservedPriceGroup.Value, mvarCompanyCode.Value)
        FindLinkMoreInfo = GGlobal.MMoreInfo.FindTicketLinkMoreInfo(priceGroupKey, ticketKey, MoreInfoKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function
    Public Function FindFirstLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim ticketKey As New GBasic.GTicketCodeUsage(Me.CompanyCode.Value, Me.Code.Value, Me.MinUnit)
        ' FindFirstTicketLinkMoreInfo takes the company and the group code as separate arguments,
        ' company first, rather than a GCodeAndCompany.
        FindFirstLinkMoreInfo = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, ticketKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function
    ''' <summary>
    ''' Uses the same existence test as FindFirstLinkTicketInPG to pick between the caller's group
    ''' and the reserved group.
    ''' </summary>
    Public Function FindFirstLinkMoreInfoInPG(ByVal PriceGroup As GPriceGroup, ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        Dim ticketKey As New GBasic.GTicketCodeUsage(Me.CompanyCode.Value, Me.Code.Value, Me.MinUnit)
        Dim Res As Boolean
        Dim ParamTicket As New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            FindFirstLinkMoreInfoInPG = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(PriceGroup.CompanyCode, PriceGroup.Code, ticketKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
        Else
            FindFirstLinkMoreInfoInPG = GGlobal.MMoreInfo.FindFirstTicketLinkMoreInfo(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, ticketKey, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
        End If
    End Function
    ''' <summary>
    ''' Continues an enumeration begun by FindFirstLinkMoreInfo or FindFirstLinkMoreInfoInPG.
    ''' </summary>
    Public Function FindNextLinkMoreInfo(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        FindNextLinkMoreInfo = GGlobal.MMoreInfo.FindNextTicketLinkMoreInfo(Me, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function
    ''' <summary>
    ''' Identical to FindNextLinkMoreInfo. The group chosen by the first call is not passed again.
    ''' </summary>
    Public Function FindNextLinkMoreInfoInPG(ByRef MoreInfo As GMoreInfo, ByRef Store As GBasic.GBBoolean, ByRef Obligatory As GBasic.GBBoolean, ByRef StartDate As GBasic.GBDate, ByRef EndDate As GBasic.GBDate, ByRef Use As Short, ByRef Order As Short, ByRef ApplyForAll As GBasic.GBBoolean) As Boolean
        FindNextLinkMoreInfoInPG = GGlobal.MMoreInfo.FindNextTicketLinkMoreInfo(Me, MoreInfo, Store, Obligatory, StartDate, EndDate, Use, Order, ApplyForAll)
    End Function
    ''' <summary>
    ''' Removes the extra-info link from this ticket's reserved-group record. A missing record gives
    ''' False.
    ''' </summary>
    Public Function UnLinkMoreInfo(ByVal MoreInfoKey As GBasic.GCodeAndCompany, ByRef GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim ParamTicket As GParamTicket
        ParamTicket = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            Res = GGlobal.MTicket.UnLinkMoreInfo(ParamTicket, MoreInfoKey, GCommit)
        End If
        UnLinkMoreInfo = Res
    End Function
    ''' <summary>
    ''' Computes the stop date in the reserved price group of the ticket's company. TicketUsage is
    ''' forwarded by reference as the unit count to apply.
    ''' </summary>
    Public Function CalculateStopValidityDate(ByRef StartValidityDate As GBasic.GBDate, ByRef TicketUsage As Short, ByRef StopValidityDate As GBasic.GBDate) As Boolean
        Return GGlobal.MTicket.CalculateStopValidityDate(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, StartValidityDate, TicketUsage, StopValidityDate)
    End Function
    ''' <summary>
    ''' The existence test uses the ticket's own mvarMinUnit, while the calculation uses the MinUnit
    ''' argument. For example, a 1..5 ticket asked for 3 units looks up its record under unit 1 and
    ''' computes with 3.
    ''' </summary>
    Public Function CalculateStopValidityDateInPG(ByVal PriceGroup As GPriceGroup, ByVal StartValidityDate As GBasic.GBDate, ByVal MinUnit As Short, ByRef StopValidityDate As GBasic.GBDate) As Boolean
        Dim Res As Boolean
        Dim ParamTicket As New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If Res Then
            CalculateStopValidityDateInPG = GGlobal.MTicket.CalculateStopValidityDate(PriceGroup.CompanyCode, PriceGroup.Code, Me, StartValidityDate, MinUnit, StopValidityDate)
        Else
            CalculateStopValidityDateInPG = GGlobal.MTicket.CalculateStopValidityDate(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, StartValidityDate, MinUnit, StopValidityDate)
        End If
    End Function
    ''' <summary>
    ''' Deletes only the printing formats of the given PFType, on this ticket's reserved-group
    ''' record.
    ''' </summary>
    Public Function DeleteAllPrintingFormats(ByVal PFType As GDeclaration.EPFType, ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket
        PT = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            Res = GGlobal.MTicket.DeleteAllPrintingFormats(PT, PFType, GCommit)
        End If
        DeleteAllPrintingFormats = Res
    End Function
    ''' <summary>
    ''' Passes the ticket itself, with no parameter lookup.
    ''' </summary>
    Public Function DeleteAllPrintMaskForTicket(ByVal gcommit As Boolean) As Boolean
        DeleteAllPrintMaskForTicket = GGlobal.MTicket.DeleteAllPrintMaskForTicket(Me, gcommit)
    End Function
    ''' <summary>
    ''' Same two-lookup pattern as CopyMoreInfos, applied to printing formats.
    ''' </summary>
    Public Function CopyPrintingFormats(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim CopyParamTicket As New GParamTicket
        Dim CopyFromParamTicket As New GParamTicket
        Dim Res As Boolean

        Res = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, CopyParamTicket)
        If Res Then
            Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, CopyFromParamTicket)
        End If

        If Res Then
            Res = GGlobal.MTicket.CopyPrintingFormats(CopyFromParamTicket, CopyParamTicket, GCommit)
        End If
        CopyPrintingFormats = Res
    End Function
    ''' <summary>
    ''' Attaches a printing format identified by company and code to the reserved-group record. A
    ''' missing record gives False.
    ''' </summary>
    Public Function LinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim ResultOK As Boolean
        Dim ParamTicket As GParamTicket

        ParamTicket = New GParamTicket
        ResultOK = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, ParamTicket)
        If ResultOK Then
            ResultOK = GGlobal.MTicket.LinkPrintingFormat(ParamTicket, PFType, PFCompanyCode, PFCode, GCommit)
        End If
        LinkPrintingFormat = ResultOK
    End Function
    ''' <summary>
    ''' Searches the reserved price group. FormatType and PrintingFormat are outputs.
    ''' </summary>
    Public Function FindPrintingFormat(ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef FormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        FindPrintingFormat = GGlobal.MTicket.FindPrintingFormat(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, SupportCompanyCode, SupportCode, PrinterTypeCode, FormatType, PrintingFormat)
    End Function
    ''' <summary>
    ''' Falls back to the reserved group when the ticket has no record in PriceGroup, mirroring the
    ''' other InPG methods.
    ''' </summary>
    Public Function FindPrintingFormatInPG(ByVal PriceGroup As GPriceGroup, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal PrinterTypeCode As GDevice.GDeclaration.EPrinterType, ByRef PrintingFormatType As GDeclaration.EPFType, ByRef PrintingFormat As GPrintingFormat) As Boolean
        Dim ResultOK As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        ResultOK = GGlobal.MTicket.FindParamTicket(PriceGroup.CompanyCode, PriceGroup.Code, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If ResultOK Then
            FindPrintingFormatInPG = GGlobal.MTicket.FindPrintingFormat(PriceGroup.CompanyCode, PriceGroup.Code, Me, SupportCompanyCode, SupportCode, PrinterTypeCode, PrintingFormatType, PrintingFormat)
        Else
            FindPrintingFormatInPG = GGlobal.MTicket.FindPrintingFormat(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, Me, SupportCompanyCode, SupportCode, PrinterTypeCode, PrintingFormatType, PrintingFormat)
        End If
    End Function
    ''' <summary>
    ''' The fallback calls FindLinkPrintingFormat, which repeats the lookup in the reserved group.
    ''' The result is False when neither group holds a record or the link is absent.
    ''' </summary>
    Public Function FindLinkPrintingFormatInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString) As Boolean
        Dim ResultOK As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        ResultOK = GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If ResultOK Then
            ResultOK = GGlobal.MTicket.FindLinkPrintingFormat(PT, PFType, PFCompanyCode, PFCode)
        Else
            ResultOK = FindLinkPrintingFormat(PFType, PFCompanyCode, PFCode)
        End If

        FindLinkPrintingFormatInPG = ResultOK
    End Function
    Public Function FindLinkPrintingFormat(ByVal PFType As GDeclaration.EPFType, ByVal PFCompanyCode As GBasic.GBString, ByVal PFCode As GBasic.GBString) As Boolean
        Dim ResultOK As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        ResultOK = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If ResultOK Then
            ResultOK = GGlobal.MTicket.FindLinkPrintingFormat(PT, PFType, PFCompanyCode, PFCode)
        End If
        FindLinkPrintingFormat = ResultOK
    End Function

    ''' <summary>
    ''' SupportType is taken by reference and forwarded. Only supports of that type are deleted from
    ''' the reserved-group record.
    ''' </summary>
    Public Function DeleteAllSupports(ByRef SupportType As GDeclaration.ETicketSupportType, ByRef GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket
        PT = New GParamTicket

        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            Res = GGlobal.MTicket.DeleteAllSupports(PT, SupportType, GCommit)
        End If
        DeleteAllSupports = Res
    End Function
    ''' <summary>
    ''' Passes the ticket itself, with no parameter lookup.
    ''' </summary>
    Public Function DeleteAllMediaForTicket(ByVal gcommit As Boolean) As Boolean
        DeleteAllMediaForTicket = GGlobal.MTicket.DeleteAllMediaForTicket(Me, gcommit)
    End Function
    ''' <summary>
    ''' Same two-lookup pattern as CopyMoreInfos, applied to supports.
    ''' </summary>
    Public Function CopySupports(ByVal CopyTicket As GTicket, ByVal GCommit As Boolean) As Boolean
        Dim CopyParamTicket As New GParamTicket
        Dim CopyFromParamTicket As New GParamTicket
        Dim Res As Boolean

        Res = GGlobal.MTicket.FindParamTicket(CopyTicket.CompanyCode, GGlobal.GDI.ReservedPriceGroup, CopyTicket.CompanyCode, CopyTicket.Code, CopyTicket.MinUnit, CopyParamTicket)
        If Res Then
            Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, CopyFromParamTicket)
        End If
        If Res Then
            Res = GGlobal.MTicket.CopySupports(CopyFromParamTicket, CopyParamTicket, GCommit)
        End If
        CopySupports = Res
    End Function
    ''' <summary>
    ''' Attaches a support of the given type, identified by company and code, to the reserved-group
    ''' record.
    ''' </summary>
    Public Function LinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString, ByVal GCommit As Boolean) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            Res = GGlobal.MTicket.LinkSupport(PT, SupportType, SupportCompanyCode, SupportCode, GCommit)
        End If
        LinkSupport = Res
    End Function
    ''' <summary>
    ''' Uses the caller's group when the ticket has a record there, and otherwise the reserved group
    ''' through FindAllSupports. Supports is filled by reference.
    ''' </summary>
    Public Function FindAllSupportsInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal SupportType As GDeclaration.ETicketSupportType, ByRef Supports As Generic.List(Of GSupport)) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        Res = GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            FindAllSupportsInPG = GGlobal.MTicket.FindAllSupports(PT, SupportType, Supports)
        Else
            FindAllSupportsInPG = FindAllSupports(SupportType, Supports)
        End If
    End Function
    ''' <summary>
    ''' When no reserved-group record exists, the function result is left at its default of False
    ''' and Supports is not touched.
    ''' </summary>
    Public Function FindAllSupports(ByVal SupportType As GDeclaration.ETicketSupportType, ByRef Supports As Generic.List(Of GSupport)) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            FindAllSupports = GGlobal.MTicket.FindAllSupports(PT, SupportType, Supports)
        End If
    End Function
    ''' <summary>
    ''' Same fallback shape as FindAllSupportsInPG, for a single support link.
    ''' </summary>
    Public Function FindLinkSupportInPG(ByVal PriceGroup_CompanyCode As GBasic.GBString, ByVal PriceGroup_Code As GBasic.GBString, ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        Res = GGlobal.MTicket.FindParamTicket(PriceGroup_CompanyCode, PriceGroup_Code, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            FindLinkSupportInPG = GGlobal.MTicket.FindLinkSupport(PT, SupportType, SupportCompanyCode, SupportCode)
        Else
            FindLinkSupportInPG = FindLinkSupport(SupportType, SupportCompanyCode, SupportCode)
        End If
    End Function
    ''' <summary>
    ''' As in FindAllSupports, a missing record leaves the result at False.
    ''' </summary>
    Public Function FindLinkSupport(ByVal SupportType As GDeclaration.ETicketSupportType, ByVal SupportCompanyCode As GBasic.GBString, ByVal SupportCode As GBasic.GBString) As Boolean
        Dim Res As Boolean
        Dim PT As GParamTicket

        PT = New GParamTicket
        Res = GGlobal.MTicket.FindParamTicket(mvarCompanyCode, GGlobal.GDI.ReservedPriceGroup, mvarCompanyCode, mvarCode, mvarMinUnit, PT)
        If Res Then
            FindLinkSupport = GGlobal.MTicket.FindLinkSupport(PT, SupportType, SupportCompanyCode, SupportCode)
        End If
    End Function
    ''' <summary>
    ''' Validation order for a new ticket: mandatory fields, code generation when the code is empty,
    ''' then the unit range, then the overlap count. Each step runs only when the previous one
    ''' passed.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim ResultOK As Boolean
        Dim company As GCompany
        Dim productType As GProductType
        Dim customerType As GCustomerType
        Dim validity As GValidity

        ResultOK = Mandatory()
        ' AndAlso limits generation to a ticket that passed Mandatory, which guarantees the three
        ' type codes below are non-empty.
        If ResultOK AndAlso mvarCode.Value = "" Then
            ' And evaluates all three length checks. Example: product type "A", customer type "B"
            ' and unit "C" give code "ABC". A code of any other length sends the ticket to the
            ' generator.
            If ProductType_Code.Value.Length = 1 And CustomerType_Code.Value.Length = 1 And Unit_Code.Value.Length = 1 Then
                mvarCode.Value = ProductType_Code.Value & CustomerType_Code.Value & Unit_Code.Value
            Else
                ' Each lookup object is filled only with its key fields. The validity object takes
                ' the unit company and unit code.
                company = New GCompany
                productType = New GProductType
                customerType = New GCustomerType
                validity = New GValidity

                company.Code.Value = mvarCompanyCode.Value
                productType.CompanyCode.Value = mvarProductType_CompanyCode.Value
                productType.Code.Value = mvarProductType_Code.Value
                customerType.CompanyCode.Value = mvarCustomerType_CompanyCode.Value
                customerType.Code.Value = mvarCustomerType_Code.Value
                validity.CompanyCode.Value = mvarUnit_CompanyCode.Value
                validity.Code.Value = mvarUnit_Code.Value

                ' If the generator reports failure, the range and overlap checks are skipped and
                ' AddNew stops.
                ResultOK = GCodeGenerator.GetTicketCode(company, productType, customerType, validity, mvarCode.Value)

            End If
        End If

        If ResultOK Then
            ResultOK = ValidateMinMaxUnit()
        End If

        If ResultOK Then
            ResultOK = ValidateOverlap()
        End If

        ValidateAddNew = ResultOK
    End Function
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function
    ''' <summary>
    ''' Runs the same checks as ValidateAddNew except code generation, so an empty code is not
    ''' filled in here.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim ResultOK As Boolean

        ResultOK = Mandatory()

        If ResultOK Then
            ResultOK = ValidateMinMaxUnit()
        End If

        'check overlapping produts
        If ResultOK Then
            ResultOK = ValidateOverlap()
        End If

        If ResultOK Then
            ' The stamp is set only after every check passed, just before UpdateTicket stores the
            ' ticket. A rejected update leaves the previous date in place.
            mvarUpdateDate.Value = Now
        End If

        ValidateUpdate = ResultOK
    End Function
    ''' <summary>
    ''' The three checks are not chained, so each failure calls Error.Init and more than one can be
    ''' issued in one call. The result is False if any failed. Str() of a positive unit adds a
    ''' leading space in the message text.
    ''' </summary>
    Private Function ValidateLinkPackage(ByRef Ticket As GTicket) As Boolean
        Dim ResultOK As Boolean

        ResultOK = True

        If mvarTType <> GBasic.GDeclaration.ETicketType.ETTPackage Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateLinkPackage1, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateLinkPackage", mvarCompanyCode.Value & " " & mvarCode.Value & " " & Str(mvarMinUnit))
            ResultOK = False
        End If

        If Ticket.TType <> GBasic.GDeclaration.ETicketType.ETTSimpleTicket Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateLinkPackage2, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateLinkPackage", Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Str(Ticket.MinUnit))
            ResultOK = False
        End If

        If mvarCompanyCode.Value <> Ticket.CompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateLinkPackage3, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateLinkTicket", mvarCompanyCode.Value & " " & Ticket.CompanyCode.Value)
            ResultOK = False
        End If

        ValidateLinkPackage = ResultOK
    End Function
    ''' <summary>
    ''' Each test is guarded by ResultOK, so only the first missing value is reported. The
    ''' company-code halves of product type, customer type and unit reuse the error value of their
    ''' code half.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim ResultOK As Boolean

        ResultOK = True

        ' And, unlike AndAlso, evaluates both sides. Both sides here are plain reads, so the
        ' result matches a short-circuit test.
        If ResultOK And mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarTType = GBasic.GDeclaration.ETicketType.ETTNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryType, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMNone Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryPriceMode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarProductType_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryProductTypeCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarProductType_CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryProductTypeCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarCustomerType_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryCustomerTypeCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarCustomerType_CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryCustomerTypeCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarUnit_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryUnitCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        If ResultOK And mvarUnit_CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EMandatoryUnitCode, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "Mandatory")
            ResultOK = False
        End If

        Mandatory = ResultOK
    End Function

    ''' <summary>
    ''' Only simple tickets are checked. Every other type passes without querying.
    ''' </summary>
    Private Function ValidateOverlap() As Boolean
        Dim ResultOK As Boolean
        Dim Count As Short

        ResultOK = True
        Count = 0

        If mvarTType = GBasic.GDeclaration.ETicketType.ETTSimpleTicket Then

            'Check if a product overlap other product (count period overlap)
            ResultOK = GGlobal.MTicket.CountOverlapTicket(Me, Count)
            ' A non-zero count overrides the call's success. For example, Count = 2 means two
            ' overlapping products and raises EValidateOverlap. A failed count call that leaves
            ' Count at 0 still returns its own False.
            If Count <> 0 Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateOverlap, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateOverlap")
                ResultOK = False
            End If

        End If

        ValidateOverlap = ResultOK
    End Function
    ''' <summary>
    ''' Two independent rules. A minimum above the maximum fails, for example 3..2. A package must
    ''' be exactly 1..1.
    ''' </summary>
    Private Function ValidateMinMaxUnit() As Boolean
        Dim ResultOK As Boolean

        ResultOK = True
        If mvarMinUnit > mvarMaxUnit Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateMinMaxUnit, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateMinMaxUnit")
            ResultOK = False
        End If
        'if this a package type, no range duration is allowed
        If mvarTType = GBasic.GDeclaration.ETicketType.ETTPackage Then
            ' The Or condition is False only when MinUnit is 1 and equals MaxUnit. So 1..1 passes,
            ' 1..3 fails with EValidateMinMaxUnitEq, and 2..1 fails both rules, calling Error.Init
            ' twice.
            If mvarMinUnit <> 1 Or mvarMinUnit <> mvarMaxUnit Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateMinMaxUnitEq, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateMinMaxUnit")
                ResultOK = False
            End If
        End If
        ValidateMinMaxUnit = ResultOK
    End Function

    Public Property LinkedCancelable() As GBasic.GBBoolean
        Get
            LinkedCancelable = mvarLinkedCancelable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarLinkedCancelable = Value
        End Set
    End Property
    Public Property DepositRequired() As GBasic.GBBoolean
        Get
            DepositRequired = mvarDepositRequired
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDepositRequired = Value
        End Set
    End Property
    Public Property TomorrowSaleAllowed() As GBasic.GBBoolean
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
    Public Property ValidityDate() As GBasic.GBDate
        Get
            ValidityDate = mvarValidityDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarValidityDate = Value
        End Set
    End Property
    Public Property EndSeason() As GBasic.GBBoolean
        Get
            EndSeason = mvarEndSeason
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarEndSeason = Value
        End Set
    End Property
    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property
    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property
    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property
    Public Property Discount() As GBasic.GBBoolean
        Get
            Discount = mvarDiscount
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDiscount = Value
        End Set
    End Property
    Public Property ProrataPrice() As GBasic.GBBoolean
        Get
            ProrataPrice = mvarProrataPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarProrataPrice = Value
        End Set
    End Property
    Public Property DefaultPrice() As GBasic.GBBoolean
        Get
            DefaultPrice = mvarDefaultPrice
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDefaultPrice = Value
        End Set
    End Property
    Public Property Duplicate() As GBasic.GBBoolean
        Get
            Duplicate = mvarDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDuplicate = Value
        End Set
    End Property
    Public Property PriceMode() As GDeclaration.ETicketPriceMode
        Get
            PriceMode = mvarPriceMode
        End Get
        Set(ByVal Value As GDeclaration.ETicketPriceMode)
            mvarPriceMode = Value
        End Set
    End Property
    Public Property OnePrinting() As GBasic.GBBoolean
        Get
            OnePrinting = mvarOnePrinting
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarOnePrinting = Value
        End Set
    End Property
    Public Property Printable() As GBasic.GBBoolean
        Get
            Printable = mvarPrintable
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarPrintable = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting this decides which rules Mandatory, ValidateOverlap, ValidateMinMaxUnit and
    ''' ValidateLinkPackage apply.
    ''' </summary>
    Public Property TType() As GBasic.GDeclaration.ETicketType
        Get
            TType = mvarTType
        End Get
        Set(ByVal Value As GBasic.GDeclaration.ETicketType)
            mvarTType = Value
        End Set
    End Property
    Public Property VariableSupport() As GBasic.GBBoolean
        Get
            VariableSupport = mvarVariableSupport
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarVariableSupport = Value
        End Set
    End Property
    Public Property DurationUnit() As GDeclaration.ERefUnit
        Get
            DurationUnit = mvarDurationUnit
        End Get
        Set(ByVal Value As GDeclaration.ERefUnit)
            mvarDurationUnit = Value
        End Set
    End Property
    Public Property Duration() As GBasic.GBDouble
        Get
            Duration = mvarDuration
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarDuration = Value
        End Set
    End Property
    Public Property WithoutUsage() As GBasic.GBBoolean
        Get
            WithoutUsage = mvarWithoutUsage
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarWithoutUsage = Value
        End Set
    End Property
    Public Property ValidityDateType() As GDeclaration.EValidityDateMode
        Get
            ValidityDateType = mvarValidityDateType
        End Get
        Set(ByVal Value As GDeclaration.EValidityDateMode)
            mvarValidityDateType = Value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property
    Public Property MaxUnit() As Short
        Get
            MaxUnit = mvarMaxUnit
        End Get
        Set(ByVal Value As Short)
            mvarMaxUnit = Value
        End Set
    End Property
    ''' <summary>
    ''' Changing this changes the key used by every parameter, link and label lookup on this object.
    ''' </summary>
    Public Property MinUnit() As Short
        Get
            MinUnit = mvarMinUnit
        End Get
        Set(ByVal Value As Short)
            mvarMinUnit = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter hands out the live GBString, so caller.Code.Value = x edits this ticket directly.
    ''' The setter stores the caller's object, so both sides share it afterwards.
    ''' </summary>
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Same sharing as Code. The company also selects the reserved price group used by the non-InPG
    ''' methods.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property
    Public Property Tax_CompanyCode() As GBasic.GBString
        Get
            Tax_CompanyCode = mvarTax_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTax_CompanyCode = Value
        End Set
    End Property
    Public Property TaxCode() As GBasic.GBString
        Get
            TaxCode = mvarTaxCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTaxCode = Value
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
    Public Property ProductType_Code() As GBasic.GBString
        Get
            ProductType_Code = mvarProductType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProductType_Code = Value
        End Set
    End Property
    Public Property ProductType_CompanyCode() As GBasic.GBString
        Get
            ProductType_CompanyCode = mvarProductType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProductType_CompanyCode = Value
        End Set
    End Property
    Public Property CustomerType_Code() As GBasic.GBString
        Get
            CustomerType_Code = mvarCustomerType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCustomerType_Code = Value
        End Set
    End Property
    Public Property CustomerType_CompanyCode() As GBasic.GBString
        Get
            CustomerType_CompanyCode = mvarCustomerType_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCustomerType_CompanyCode = Value
        End Set
    End Property
    Public Property Unit_Code() As GBasic.GBString
        Get
            Unit_Code = mvarUnit_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUnit_Code = Value
        End Set
    End Property
    Public Property Unit_CompanyCode() As GBasic.GBString
        Get
            Unit_CompanyCode = mvarUnit_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarUnit_CompanyCode = Value
        End Set
    End Property
    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property
    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property
    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property
    ''' <summary>
    ''' The getter and setter convert between the Integer field and the enum implicitly, which
    ''' Option Strict Off permits.
    ''' </summary>
    Public Property SaleValidityRule() As GDeclaration.ESaleValidityRule
        Get
            SaleValidityRule = mvarSaleValidityRule
        End Get
        Set(ByVal Value As GDeclaration.ESaleValidityRule)
            mvarSaleValidityRule = Value
        End Set
    End Property
    Public Property Support_CompanyCode() As GBasic.GBString
        Get
            Support_CompanyCode = mvarSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_CompanyCode = Value
        End Set
    End Property
    Public Property Support_Code() As GBasic.GBString
        Get
            Support_Code = mvarSupport_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSupport_Code = Value
        End Set
    End Property
    Public Property CRetraining() As GBasic.GBBoolean
        Get
            CRetraining = mvarCRetraining
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCRetraining = Value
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
    Public Property CDuplicate() As GBasic.GBBoolean
        Get
            CDuplicate = mvarCDuplicate
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarCDuplicate = Value
        End Set
    End Property
    Public Property CSupport_CompanyCode() As GBasic.GBString
        Get
            CSupport_CompanyCode = mvarCSupport_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCSupport_CompanyCode = Value
        End Set
    End Property
    Public Property CSupport_Code() As GBasic.GBString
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
    Public Property ReloadGroupTicket_CompanyCode() As GBasic.GBString
        Get
            ReloadGroupTicket_CompanyCode = mvarReloadGroupTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_CompanyCode = Value
        End Set
    End Property
    Public Property ReloadGroupTicket_Code() As GBasic.GBString
        Get
            ReloadGroupTicket_Code = mvarReloadGroupTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarReloadGroupTicket_Code = Value
        End Set
    End Property
    Public Property PermissionType() As GDeclaration.ETicketPermissionType
        Get
            PermissionType = mvarPermissionType
        End Get
        Set(ByVal Value As GDeclaration.ETicketPermissionType)
            mvarPermissionType = Value
        End Set
    End Property
    Public Property PermissionNumberOfUnits() As GBasic.GBLong
        Get
            PermissionNumberOfUnits = mvarPermissionNumberOfUnits
        End Get
        Set(ByVal Value As GBasic.GBLong)
            mvarPermissionNumberOfUnits = Value
        End Set
    End Property
    Public Property PaylaterContractOver_Code() As GBasic.GBString
        Get
            PaylaterContractOver_Code = mvarPaylaterContractOver_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_Code = Value
        End Set
    End Property
    Public Property PaylaterContractOver_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractOver_CompanyCode = mvarPaylaterContractOver_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractOver_CompanyCode = Value
        End Set
    End Property
    Public Property PaylaterContractOver_Type() As GDeclaration.ETicketPaylaterContractType
        Get
            PaylaterContractOver_Type = mvarPaylaterContractOver_Type
        End Get
        Set(ByVal Value As GDeclaration.ETicketPaylaterContractType)
            mvarPaylaterContractOver_Type = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_Code() As GBasic.GBString
        Get
            PaylaterContractRefund_Code = mvarPaylaterContractRefund_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_Code = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_CompanyCode() As GBasic.GBString
        Get
            PaylaterContractRefund_CompanyCode = mvarPaylaterContractRefund_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPaylaterContractRefund_CompanyCode = Value
        End Set
    End Property
    Public Property PaylaterContractRefund_Type() As GDeclaration.ETicketPaylaterContractType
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
    ''' Exposes the plain Long by value, unlike the wrapper-typed properties.
    ''' </summary>
    Public Property SortOrder() As Long
        Get
            Return mvarSortOrder
        End Get
        Set(ByVal value As Long)
            mvarSortOrder = value
        End Set
    End Property
    Public Property UsedForStock() As GBasic.GBBoolean
        Get
            Return mvarUsedForStock
        End Get
        Set(ByVal value As GBasic.GBBoolean)
            mvarUsedForStock = value
        End Set
    End Property

    ''' <summary>
    ''' An invalid ticket returns False with no error message. With no calendar code, any date is
    ''' accepted. With a calendar, MTicket.FindPeriodType must find a period type for date d; the
    ''' period it fills is not used further.
    ''' </summary>
    Public Function ValidateSale(ByVal d As GBasic.GBDate) As Boolean
        Dim PeriodT As New GPeriodType
        ValidateSale = True

        'check if valid
        If Not mvarValid.Value Then
            ValidateSale = False
        Else
            If mvarCalendar_Code.Value <> "" Then
                ValidateSale = GGlobal.MTicket.FindPeriodType(Me, d, PeriodT)
                If Not ValidateSale Then
                    'Error msg
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 21, EError.EValidateSale, GBasic.GDeclaration.EErrorLevel.ELError, "GTicket", "ValidateSale")
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Delegates with this ticket as the reload source.
    ''' </summary>
    Public Function GetReloadTicketsHSH2(ByVal PriceGroup As GPriceGroup, ByVal CashDeskModelCode As String) As GBasic.GItemList
        Return GGlobal.MTicket.GetReloadTicketsHSH2(PriceGroup, CashDeskModelCode, Me)
    End Function
    Public Function GetReloadTicketsSki370(ByVal PriceGroup As GPriceGroup, ByVal CashDeskModelCode As String) As GBasic.GItemList
        Return GGlobal.MTicket.GetReloadTicketsSki370(PriceGroup, CashDeskModelCode, Me)
    End Function
    ''' <summary>
    ''' Returns a ticket key from MTicket and also fills PermissionNumberOfUnits and Amount by
    ''' reference.
    ''' </summary>
    Public Function GetPaylaterDataHSH2(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        Return GGlobal.MTicket.GetPaylaterDataHSH2(PriceGroup, Me, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    ''' <summary>
    ''' Called only from New. Fields declared with New already hold wrapper objects here, so this
    ''' sets their values. Defaults include a 1..1 range, TType ETTNone (Mandatory rejects it until
    ''' set), automatic price mode, status 1, and the valid, printable, default-price,
    ''' linked-cancelable and tomorrow-sale flags set to True.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarMinUnit = 1
        mvarMaxUnit = 1
        mvarTType = GBasic.GDeclaration.ETicketType.ETTNone
        mvarLabel.Value = ""
        mvarValidityDateType = GDeclaration.EValidityDateMode.EVDMUnit
        mvarDurationUnit = GDeclaration.ERefUnit.ERUNone
        mvarWithoutUsage.Value = False
        mvarEndSeason.Value = False
        mvarPriceMode = GDeclaration.ETicketPriceMode.ETPMAutomaticPrice
        mvarTax_CompanyCode.Value = ""
        mvarTaxCode.Value = ""
        mvarStatus = CType(1, Byte)
        ' Now is read twice, so the insert and update stamps can differ by a few ticks.
        mvarInsertDate.Value = CDate(Now)
        mvarUpdateDate.Value = CDate(Now)
        mvarProductType_Code.Value = ""
        mvarProductType_CompanyCode.Value = ""
        mvarCustomerType_Code.Value = ""
        mvarCustomerType_CompanyCode.Value = ""
        mvarUnit_CompanyCode.Value = ""
        mvarUnit_Code.Value = ""
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Code.Value = ""
        mvarSupport_CompanyCode.Value = ""
        mvarSupport_Code.Value = ""
        mvarPrintable.Value = True
        mvarOnePrinting.Value = False
        mvarDuplicate.Value = False
        mvarDefaultPrice.Value = True
        mvarProrataPrice.Value = False
        mvarDiscount.Value = False
        mvarValid.Value = True
        mvarVariableSupport.Value = False
        mvarCalendar_Type.Value = 0
        ' The validity date starts as the wrapper's null state rather than any date value.
        mvarValidityDate.SetDateNull()
        mvarCRetraining.Value = False
        mvarCRetrainingType = GDeclaration.ERetrainingType.ERTTicket
        mvarCDuplicate.Value = False
        mvarCSupport_CompanyCode.Value = ""
        mvarCSupport_Code.Value = ""
        mvarCVariableSupport.Value = False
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
        mvarLinkedCancelable.Value = True
        mvarTomorrowSaleAllowed.Value = True
        mvarUsedForStock.Value = False
        mvarDepositRequired.Value = False

    End Sub
    ''' <summary>
    ''' The public parameterless constructor lets the finder methods create an empty ticket and have
    ''' it filled.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' TicketGroupCode is forwarded by reference to MTicket.GetTypeOfTicket.
    ''' </summary>
    Public Function GetType_Renamed(ByRef TicketGroupCode As GBasic.GBString) As Boolean
        GetType_Renamed = GGlobal.MTicket.GetTypeOfTicket(TicketGroupCode, Me)
    End Function
    ''' <summary>
    ''' Reads the company's tickets ordered by code, then minimum unit, and emits one item per unit
    ''' of each row's range. Example: code "ABC" with range 1..3 gives ABC01, ABC02 and ABC03.
    ''' WithSuppliers only appends "-" plus the company to labels and is passed to the list
    ''' constructor; the query itself is filtered on the given company.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim SQLQuery As String
        Dim ResultOK As Boolean
        Dim it As GBasic.GItem
        Dim itl As GBasic.GItemList
        Dim Code As String
        Dim RdoTicket As GBasic.GMDBResultSet
        Dim CompanyCode As String
        Dim MinUnit As Short
        Dim MaxUnit As Short
        Dim CurrentUnit As Short
        Dim Label As String

        SQLQuery = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Label FROM Ticket"

        SQLQuery = SQLQuery & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        'order by code to get all product of a same group togethers
        SQLQuery = SQLQuery & " ORDER BY Code, MinUnit, CompanyCode"

        'arrange the result in a item list
        itl = New GBasic.GItemList(WithSuppliers)

        RdoTicket = Nothing
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RdoTicket)

        If ResultOK Then
            ' These are reassigned on every row; the initial values are not read.
            Code = Nothing
            CompanyCode = Nothing
            MinUnit = 0
            MaxUnit = 0
            Label = Nothing
            While Not RdoTicket.EOF
                CompanyCode = RdoTicket.rdoColumns("CompanyCode").Value
                MinUnit = RdoTicket.rdoColumns("MinUnit").Value
                MaxUnit = RdoTicket.rdoColumns("MaxUnit").Value
                Label = RdoTicket.rdoColumns("Label").Value
                If WithSuppliers Then
                    Label = Label & "-" & CompanyCode
                End If

                ' A row whose MinUnit exceeds MaxUnit produces no items.
                For CurrentUnit = MinUnit To MaxUnit
                    ' The "00" format pads the unit to two digits: 3 becomes "03" and 12 stays
                    ' "12". The stored code is trimmed first.
                    Code = Trim(RdoTicket.rdoColumns("Code").Value) & CurrentUnit.ToString("00")
                    it = New GBasic.GItem(Code, CompanyCode, Label)
                    itl.Add(it)
                Next CurrentUnit
                RdoTicket.MoveNext()
            End While
            RdoTicket.Close()
        End If

        MakeItemListWithoutCode = itl
    End Function

    ''' <summary>
    ''' Builds the same company query as MakeItemListWithoutCode. It hands the query to the general
    ''' overload as sorted, without a company suffix, with one item per row.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        Dim query As String
        query = "SELECT CompanyCode,Code,MinUnit,MaxUnit,Label FROM Ticket"

        query = query & " WHERE CompanyCode" & Company.Code.VBtoSQLEgal
        'order by code to get all product of a same group togethers
        query = query & " ORDER BY Code, MinUnit, CompanyCode"

        Return MakeItemList(True, False, query, "Code", "CompanyCode", "Label", "MinUnit", "MaxUnit")
    End Function
    ''' <summary>
    ''' The caller supplies the query and its column names, so any result set with those columns
    ''' works. Unlike MakeItemListWithoutCode, this emits one item per row, coded with the minimum
    ''' unit only.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String, ByVal MinUnitField As String, ByVal MaxUnitField As String) As GBasic.GItemList
        Dim res As Boolean
        Dim it As GBasic.GItem
        Dim tl As GBasic.GItemList
        Dim RdoTicket As GBasic.GMDBResultSet
        tl = New GBasic.GItemList(bDisplayCompanyCode, IsSortedByCodeAndCompanyCode)
        RdoTicket = Nothing

        ' One GBString is reused for the code and later for the label column. SQLToVB overwrites
        ' its value on each read.
        Dim code As New GBasic.GBString
        Dim company As New GBasic.GBString
        res = GGlobal.MDB.ExecuteQueryWithResultNoNbr(query, RdoTicket)
        If res Then
            Dim minUnit As Short
            Dim maxUnit As Short
            While Not RdoTicket.EOF
                code.SQLToVB(RdoTicket.rdoColumns(CodeField).Value)
                minUnit = RdoTicket.rdoColumns(MinUnitField).Value

                it = New GBasic.GItem()
                ' Str gives positive numbers a leading space, which Trim removes. Code "ABC" with
                ' minimum unit 2 becomes "ABC2".
                it.Code = code.Value & Trim(Str(minUnit))
                company.SQLToVB(RdoTicket.rdoColumns(CompanyCodeField).Value)
                it.Suffix = company.Value

                maxUnit = RdoTicket.rdoColumns(MaxUnitField).Value
                it.Label = it.Code & ".." & Trim(Str(maxUnit))
                ' maxUnit is reused as a pad width. For a label "ABC2..5" of 7 characters, the
                ' width is 12 − 7 = 5 with long product codes, otherwise 10 − 7 = 3.
                maxUnit = IIf(GGlobal.GDI.IsLongProductCode, 12, 10) - it.Label.Length
                ' The company suffix is appended after the width was measured, so it does not
                ' shrink the padding.
                If bDisplayCompanyCode Then
                    it.Label = it.Label & "-" & company.Value
                End If
                code.SQLToVB(RdoTicket.rdoColumns(LabelField).Value)
                ' PadLeft to the label length plus the width puts that many spaces before the
                ' text. Example: "ABC2..5" followed by three spaces and then the label.
                it.Label = it.Label & code.Value.PadLeft(code.Value.Length + maxUnit)
                tl.Add(it)
                RdoTicket.MoveNext()
            End While
            RdoTicket.Close()
        End If

        MakeItemList = tl
    End Function

    ''' <summary>
    ''' One item per distinct company, code and label, with no unit suffix. A code that has
    ''' different labels therefore appears more than once.
    ''' </summary>
    Public Shared Function MakeCodeList(ByVal company As GCompany) As GBasic.GItemList
        Dim SQLQuery As String
        Dim ResultOK As Boolean
        Dim it As GBasic.GItem
        Dim itl As GBasic.GItemList
        Dim RdoTicket As GBasic.GMDBResultSet
        Dim Code As New GBasic.GBString
        Dim CompanyCode As New GBasic.GBString

        SQLQuery = "SELECT DISTINCT CompanyCode,Code,Label FROM Ticket"

        SQLQuery &= " WHERE CompanyCode" & company.Code.VBtoSQLEgal
        'order by code to get all product of a same group togethers
        SQLQuery &= " ORDER BY Code, CompanyCode"
        'remove duplicated code (which is also the group code)
        'arrange the result in a item list
        itl = New GBasic.GItemList(False)

        RdoTicket = Nothing

        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RdoTicket)

        If ResultOK Then
            While Not RdoTicket.EOF
                Code.SQLToVB(RdoTicket.rdoColumns("Code").Value)
                it = New GBasic.GItem
                it.Code = Code.Value
                CompanyCode.SQLToVB(RdoTicket.rdoColumns("CompanyCode").Value)
                it.Suffix = CompanyCode.Value
                ' The Code wrapper is reused to read the label column.
                Code.SQLToVB(RdoTicket.rdoColumns("Label").Value)
                it.Label = Code.Value
                itl.Add(it)
                RdoTicket.MoveNext()
            End While
            RdoTicket.Close()
        End If

        MakeCodeList = itl
    End Function

    Public Shared Function MakeItemListProductType(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean) As GBasic.GItemList
        Dim SQLQuery As String
        Dim ResultOK As Boolean
        Dim RdoTicket As GBasic.GMDBResultSet
        ' Items are tagged with Company.Code rather than the row's company, even when suppliers'
        ' rows are included.
        Dim il As New GBasic.GItemList(Company.IsOtherConfigSuppliers)
        Dim LastListedUnit As Integer
        Dim ProductType As GProductType
        Dim Unit As GUnit
        Dim i As Short
        Dim MinUnit As Short
        Dim MaxUnit As Short
        Dim it As GBasic.GItem
        Dim Code As String
        Dim Label As String

        ' ConfigCodeToSQLEgal(WithSuppliers) builds the company condition, which can widen it
        ' beyond the company's own code.
        SQLQuery = "SELECT DISTINCT ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit FROM Ticket WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " ORDER BY ProductType_CompanyCode, ProductType_Code, Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit"

        RdoTicket = Nothing
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RdoTicket)

        ' A failed query returns the empty list without opening a record set.
        If Not ResultOK Then Return il

        ' ProductType and Unit persist across rows as the last successfully looked-up pair.
        ' Consecutive rows of the same pair skip the GDI lookups.
        ProductType = New GProductType

        Unit = New GUnit
        LastListedUnit = 0
        While Not RdoTicket.EOF
            Dim ProductTypeCompanyCode As New GBasic.GBString
            Dim ProductTypeCode As New GBasic.GBString
            Dim UnitCompanyCode As New GBasic.GBString
            Dim UnitCode As New GBasic.GBString

            ProductTypeCompanyCode.SQLToVB(RdoTicket.rdoColumns("ProductType_CompanyCode").Value)
            ProductTypeCode.SQLToVB(RdoTicket.rdoColumns("ProductType_Code").Value)
            UnitCompanyCode.SQLToVB(RdoTicket.rdoColumns("Unit_CompanyCode").Value)
            UnitCode.SQLToVB(RdoTicket.rdoColumns("Unit_Code").Value)
            MinUnit = RdoTicket.rdoColumns("MinUnit").Value
            MaxUnit = RdoTicket.rdoColumns("MaxUnit").Value

            ' The first row of a new product type, or of a new unit within the same type, takes
            ' the lookup branch. It lists its full range and then resets the coverage through
            ' LastListedUnit = MaxUnit.
            If (ProductType.Code.Value = ProductTypeCode.Value And ProductType.CompanyCode.Value = ProductTypeCompanyCode.Value) Then
                If (Unit.Code.Value = UnitCode.Value And Unit.CompanyCode.Value = UnitCompanyCode.Value) Then
                    ' Rows come sorted by product type, unit and MinUnit. LastListedUnit holds the
                    ' highest unit already listed for the current product type and unit. A row
                    ' whose whole range is already covered adds nothing.
                    If MaxUnit <= LastListedUnit Then
                        GoTo nextRecord
                    End If
                    ' Example with rows 1..2, 1..3 and 2..5 of one pair. The first lists 1 and 2
                    ' (covered up to 2). The second is trimmed to 3..3 (covered up to 3). The
                    ' third is trimmed to 4..5 (covered up to 5).
                    If MinUnit <= LastListedUnit Then MinUnit = LastListedUnit + 1
                Else
                    ' A unit that cannot be found skips the row. LastListedUnit keeps its previous
                    ' value.
                    If Not GGlobal.GDI.FindUnit(UnitCompanyCode, UnitCode, Unit) Then
                        GoTo nextRecord
                    End If
                End If
            Else
                If Not GGlobal.GDI.FindProductType(ProductTypeCompanyCode, ProductTypeCode, ProductType) Then
                    GoTo nextRecord
                End If
                If Not GGlobal.GDI.FindUnit(UnitCompanyCode, UnitCode, Unit) Then
                    GoTo nextRecord
                End If
            End If

            ' The unit is appended without padding, so unit 10 of "P" and "U" gives "PU10". With
            ' displayCode the code is padded to five characters before the label.
            For i = MinUnit To MaxUnit
                Code = ProductTypeCode.Value & UnitCode.Value & i.ToString
                Label = ProductType.Label.Value & " " & Unit.Label.Value & " " & i.ToString
                If displayCode Then Label = Code.PadRight(5) & Label
                it = New GBasic.GItem(Code, Company.Code.Value, Label)

                il.Add(it)
            Next i
            ' Coverage is recorded only after a row has been listed. Rows skipped through
            ' nextRecord leave LastListedUnit as it was.
            LastListedUnit = MaxUnit
' Every path, including skips, reaches MoveNext here, so the loop always advances.
nextRecord:
            RdoTicket.MoveNext()
        End While

        'close RdoTicket record set 
        RdoTicket.Close()

        MakeItemListProductType = il
    End Function

    ''' <summary>
    ''' Same coverage trimming as MakeItemListProductType, keyed by unit alone. Each item's label
    ''' comes from the validity for that unit number when one exists.
    ''' </summary>
    Public Shared Function MakeItemListUnitAndUsage(ByVal Company As GCompany, ByVal WithSuppliers As Boolean, ByVal displayCode As Boolean) As GBasic.GItemList
        Dim SQLQuery As String
        Dim ResultOK As Boolean
        Dim RdoTicket As GBasic.GMDBResultSet
        Dim il As New GBasic.GItemList(Company.IsOtherConfigSuppliers)
        Dim LastListedUnit As Integer
        Dim Unit As GUnit
        Dim i As Short
        Dim MinUnit As Short
        Dim MaxUnit As Short
        Dim it As GBasic.GItem
        Dim Code As String
        Dim Label As String
        Dim Validity As GValidity

        'choose important attribute of each group product having the same part as code
        'dISTINCT Codex but still different in code x
        SQLQuery = "SELECT DISTINCT Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit FROM Ticket WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers) & " ORDER BY Unit_CompanyCode, Unit_Code, MinUnit, MaxUnit"

        RdoTicket = Nothing
        ResultOK = GGlobal.MDB.ExecuteQueryWithResultNoNbr(SQLQuery, RdoTicket)

        If Not ResultOK Then Return il

        ' Starting from Nothing forces a unit lookup on the first row.
        Unit = Nothing
        LastListedUnit = 0
        While Not RdoTicket.EOF
            Dim UnitCompanyCode As New GBasic.GBString
            Dim UnitCode As New GBasic.GBString

            UnitCompanyCode.SQLToVB(RdoTicket.rdoColumns("Unit_CompanyCode").Value)
            UnitCode.SQLToVB(RdoTicket.rdoColumns("Unit_Code").Value)
            MinUnit = RdoTicket.rdoColumns("MinUnit").Value
            MaxUnit = RdoTicket.rdoColumns("MaxUnit").Value

            If Unit IsNot Nothing AndAlso (Unit.Code.Value = UnitCode.Value AndAlso Unit.CompanyCode.Value = UnitCompanyCode.Value) Then
                If MaxUnit <= LastListedUnit Then
                    GoTo nextRecord
                End If
                If MinUnit <= LastListedUnit Then MinUnit = LastListedUnit + 1
            Else
                ' When GetUnit returns Nothing, Unit stays Nothing, so the next row looks its unit
                ' up again.
                Unit = GDataProxy.GetUnit(UnitCompanyCode, UnitCode)
                If Unit Is Nothing Then
                    GoTo nextRecord
                End If
            End If

            For i = MinUnit To MaxUnit
                Code = UnitCode.Value & i.ToString
                ' Example: unit "D" labelled "Day" with no validity for 3 gives code "D3" and
                ' label "3 Day". With displayCode the label becomes "D3 3 Day".
                Validity = GDataProxy.GetValidity(Unit.CompanyCode, Unit.Code, i)
                If Validity IsNot Nothing Then
                    Label = Validity.Label.Value
                Else
                    Label = i.ToString & " " & Unit.Label.Value
                End If
                If displayCode Then Label = Code.PadRight(3) & Label
                it = New GBasic.GItem(Code, Company.Code.Value, Label)

                il.Add(it)
            Next i
            LastListedUnit = MaxUnit
nextRecord:
            RdoTicket.MoveNext()
        End While

        'close RdoTicket record set
        RdoTicket.Close()

        MakeItemListUnitAndUsage = il
    End Function

    ''' <summary>
    ''' Localized labels are keyed by company, code and minimum unit with the ETicket object type.
    ''' The unit is widened to Integer here, while AddNewLocalizedLabel passes it as Short.
    ''' </summary>
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, CInt(Me.MinUnit), GDeclaration.ELocalizationObjectType.ETicket, GCommit)
    End Function
    ''' <summary>
    ''' Same key as DeleteLocalizedLabels, limited to one language.
    ''' </summary>
    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.DeleteAll(Me.CompanyCode, Me.Code, CInt(Me.MinUnit), GDeclaration.ELocalizationObjectType.ETicket, Language, GCommit)
    End Function
    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(Me.CompanyCode, Me.Code, Me.MinUnit, LabelView, GDeclaration.ELocalizationObjectType.ETicket, GCommit)
    End Function

    ''' <summary>
    ''' Three-step fallback: the expected language, then the default language, then the ticket's own
    ''' label tagged with the default language. The last step writes into the caller's GLabelView,
    ''' so Label must be an existing object. False means neither a localized label nor the ticket
    ''' was found.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Integer, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim ticket As New GTicket
        If FindBestLocalizedLabel(CompanyCode, Code, CShort(MinUnit), ExpectedLanguage, Label) Then
            Return True
        ElseIf GGlobal.GDI.FindTicket(CompanyCode, Code, CShort(MinUnit), ticket) Then
            ' default label
            Label.Label = ticket.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function
    ''' <summary>
    ''' Never fails. Without any localized text it returns the given ticket's label, tagged with the
    ''' default language, and does not reload the ticket.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal Ticket As GTicket, ByVal ExpectedLanguage As GDeclaration.EListLanguage) As GLabelView
        Dim result As New GLabelView
        If Not FindBestLocalizedLabel(Ticket.CompanyCode, Ticket.Code, Ticket.MinUnit, ExpectedLanguage, result) Then
            ' default label
            result.Label = Ticket.Label.Value
            result.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return result
    End Function

    ''' <summary>
    ''' When the expected language already is the default, the second lookup is skipped because it
    ''' would repeat the first.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByVal ExpectedLanguage As GDeclaration.EListLanguage, ByRef Label As GLabelView) As Boolean
        If GTicket.FindTicketLabel(CompanyCode, Code, MinUnit, ExpectedLanguage, False, Label) Then
            Return True
        ElseIf ExpectedLanguage <> GGlobal.GDI.DefaultLanguage AndAlso GTicket.FindTicketLabel(CompanyCode, Code, MinUnit, GGlobal.GDI.DefaultLanguage, False, Label) Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' Language is forwarded by reference to MLocalizedLabel.Find.
    ''' </summary>
    Public Shared Function FindTicketLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short, ByRef Language As GDeclaration.EListLanguage, ByVal withErrMsgBox As Boolean, ByRef Label As GLabelView) As Boolean
        FindTicketLabel = MLocalizedLabel.Find(CompanyCode, Code, MinUnit, Language, GDeclaration.ELocalizationObjectType.ETicket, Label)
    End Function
    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal MinUnit As Short) As GLabelView()
        Return MLocalizedLabel.FindAll(CompanyCode, Code, MinUnit, GDeclaration.ELocalizationObjectType.ETicket)
    End Function

    ''' <summary>
    ''' Example: code "ABC" with range 2..2 gives "ABC2", and range 1..3 gives "ABC1..3". ERCodeName
    ''' yields "ABC1..3 Label" and ERNameCode yields "Label (ABC1..3)".
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim ProdCode As String
        Dim DPres As GDataPresentation

        DPres = GDataProxy.GetDataPresentation(Me.CompanyCode.Value, GDeclaration.EDataType.EDTProduct)

        ProdCode = IIf(Me.mvarMinUnit = Me.mvarMaxUnit, Me.mvarCode.Value & CStr(Me.mvarMinUnit), Me.mvarCode.Value & CStr(Me.mvarMinUnit) & ".." & CStr(Me.mvarMaxUnit))

        If DPres IsNot Nothing Then
            Select Case DPres.Representation
                Case GDeclaration.ERepresentation.ERName
                    Return mvarLabel.Value
                Case GDeclaration.ERepresentation.ERCodeName
                    Return ProdCode & " " & mvarLabel.Value
                Case GDeclaration.ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & ProdCode & ")"
            End Select
        End If

        ' Used when there is no product presentation for the company or its representation is none
        ' of the three handled. Object.ToString returns the type's full name.
        Return MyBase.ToString()

    End Function


End Class
