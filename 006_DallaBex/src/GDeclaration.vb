''' <summary>
''' Declares the enumerations the program passes around as integer codes: domain identifiers, report
''' columns, advanced search criteria, comparison operators, data and limit types, call modes and
''' work tables, plus one module-level PrintList variable. Most enums number members by chaining
''' each one to the previous member plus one, so a member's integer depends on every line before it.
''' A few use explicit powers of two instead, and several start at 1, leaving 0 without a named
''' member. As a public Module, its members can be used without qualification throughout the
''' project.
''' </summary>
Public Module GDeclaration

#Region "Enum"

    ''' <summary>
    ''' Chained with uneven steps: EGGCGMClient 0, EGGCGDallaBex 1, EGGCSexe 1+2 = 3, EUIDDTitleList
    ''' 3+2 = 5, EGGCGClient 5+6 = 11, then +1 each through EGGCGBadgeHisto 34. The integers 2, 4
    ''' and 6 to 10 belong to no member, and changing any step shifts every later value.
    ''' </summary>
    Public Enum EGGCDomain
        EGGCGMClient = 0
        EGGCGDallaBex = EGGCGMClient + 1
        EGGCSexe = EGGCGDallaBex + 2
        EUIDDTitleList = EGGCSexe + 2
        EGGCGClient = EUIDDTitleList + 6
        EGGCDSaleHistoGrpCriteria = EGGCGClient + 1
        EGGCDPaymentHistoGrpCriteria = EGGCDSaleHistoGrpCriteria + 1
        EGGCClientSaleOperation = EGGCDPaymentHistoGrpCriteria + 1
        EGGCClientPaymentOperation = EGGCClientSaleOperation + 1
        EGGCValidateGCConfig = EGGCClientPaymentOperation + 1
        EGGCDOrderHistoGrpCriteria = EGGCValidateGCConfig + 1
        EGGCDPaymentOrderHistoGrpCriteria = EGGCDOrderHistoGrpCriteria + 1
        EGGCGMOrder = EGGCDPaymentOrderHistoGrpCriteria + 1
        EGGCGMoreInfoAutorised = EGGCGMOrder + 1
        EGGCGMSaleClient = EGGCGMoreInfoAutorised + 1
        EGGCGFamily = EGGCGMSaleClient + 1
        EGGCGMFamily = EGGCGFamily + 1
        EGGCGMember = EGGCGMFamily + 1
        EGGCGCConfig = EGGCGMember + 1
        EGGCGRefCriteriaAdvanced = EGGCGCConfig + 1
        EGGCGComparison = EGGCGRefCriteriaAdvanced + 1
        EGGCGMLimit = EGGCGComparison + 1
        EGGCGDataType = EGGCGMLimit + 1
        EGGCGBooleanValue = EGGCGDataType + 1
        EGGCGKindValue = EGGCGBooleanValue + 1
        EGGCGLimit = EGGCGKindValue + 1
        EGGCDMilesHistoGrpCriteria = EGGCGLimit + 1
        EGGCGBadgeHisto = EGGCDMilesHistoGrpCriteria + 1
    End Enum

    Public Enum EOrderInvoice
        EOIAlways = 0
        EOINever = 1
        EOIAskFor = 2
    End Enum

    ''' <summary>
    ''' Chained from ERCOOther 0 to ERCOFRef 10; ERCOOther, at 0, is also what an unset variable of
    ''' this type holds.
    ''' </summary>
    Public Enum EReportColOrder
        ERCOOther = 0
        ERCOCode = ERCOOther + 1
        ERCOName = ERCOCode + 1
        ERCOSurname = ERCOName + 1
        ERCOPostCode = ERCOSurname + 1
        ERCOTown = ERCOPostCode + 1
        ERCOCountry = ERCOTown + 1
        ERCOCust = ERCOCountry + 1
        ERCOType = ERCOCust + 1
        ERCOCRef = ERCOType + 1
        ERCOFRef = ERCOCRef + 1
    End Enum

    ''' <summary>
    ''' Runs 0 to 8 with ERCMLink last, overlapping EReportColOrder numerically, so an integer alone
    ''' does not tell which enum it came from.
    ''' </summary>
    Public Enum EReportColFamily
        ERCFOther = 0
        ERCFFCode = ERCFOther + 1
        ERCFFRef = ERCFFCode + 1
        ERCFFLabel = ERCFFRef + 1
        ERCFFType = ERCFFLabel + 1
        ERCFCCode = ERCFFType + 1
        ERCFCRef = ERCFCCode + 1
        ERCFCName = ERCFCRef + 1
        ERCMLink = ERCFCName + 1
    End Enum

    ''' <summary>
    ''' ERCANone is -1 so that every real criterion, from ERCAClientCode 0, is a non-negative index;
    ''' the chain ends at ERCAOrderType 65, giving 66 criteria. Inserting a line mid-chain renumbers
    ''' all later members, so new criteria belong at the end.
    ''' </summary>
    Public Enum ERefCriteriaAdvanced
        ERCANone = -1
        ERCAClientCode = 0
        ERCAClientName = ERCAClientCode + 1
        ERCAClientSurname = ERCAClientName + 1
        ERCABirthDate = ERCAClientSurname + 1
        ERCAPostalCode = ERCABirthDate + 1
        ERCACountry = ERCAPostalCode + 1
        ERCANationality = ERCACountry + 1
        ERCAKind = ERCANationality + 1
        ERCAClientType = ERCAKind + 1
        ERCAClientCardType = ERCAClientType + 1
        ERCABadgeHistoValid = ERCAClientCardType + 1
        ERCAClientCreationDate = ERCABadgeHistoValid + 1
        ERCANPAI = ERCAClientCreationDate + 1
        ERCAClientExternalRef = ERCANPAI + 1
        ERCAFamilyExternalRef = ERCAClientExternalRef + 1
        ERCANumCard = ERCAFamilyExternalRef + 1
        ERCAEndValidityCard = ERCANumCard + 1
        ERCACardCreationDate = ERCAEndValidityCard + 1
        ERCASaleDate = ERCACardCreationDate + 1
        ERCAAccountDate = ERCASaleDate + 1
        ERCAContractCustomerCode = ERCAAccountDate + 1
        ERCAPriceGroup = ERCAContractCustomerCode + 1
        ERCATicket = ERCAPriceGroup + 1
        ERCAPaymentType = ERCATicket + 1
        ERCANumberOfMember = ERCAPaymentType + 1
        ERCASummonSales = ERCANumberOfMember + 1
        ERCASummonPayments = ERCASummonSales + 1
        ERCASummonBoughtTime = ERCASummonPayments + 1
        ERCAMailingAutorized = ERCASummonBoughtTime + 1
        ERCAFamilyChef = ERCAMailingAutorized + 1
        ERCAOrderCode = ERCAFamilyChef + 1
        ERCASendToHome = ERCAOrderCode + 1
        ERCAOrderSource = ERCASendToHome + 1
        ERCAOrderStatus = ERCAOrderSource + 1
        ERCASaleCDM = ERCAOrderStatus + 1
        ERCAExpectedSale = ERCASaleCDM + 1
        ERCAOrderRecord = ERCAExpectedSale + 1
        ERCAOrderDate = ERCAOrderRecord + 1
        ERCAOrderEdition = ERCAOrderDate + 1
        ERCAOrderCancelReason = ERCAOrderEdition + 1
        ERCAOrderCancel = ERCAOrderCancelReason + 1
        ERCAOrderExternalRef = ERCAOrderCancel + 1
        ERCAOrderClientCode = ERCAOrderExternalRef + 1
        ERCAOrderTicket = ERCAOrderClientCode + 1
        ERCASummonOrders = ERCAOrderTicket + 1
        ERCAPayOrderCode = ERCASummonOrders + 1
        ERCAPayOrderRecord = ERCAPayOrderCode + 1
        ERCAPayOrderDate = ERCAPayOrderRecord + 1
        ERCAPayOrderPaymentType = ERCAPayOrderDate + 1
        ERCAPayOrderCurrency = ERCAPayOrderPaymentType + 1
        ERCAPayOrderEncash = ERCAPayOrderCurrency + 1
        ERCAPayOrderEndValidity = ERCAPayOrderEncash + 1
        ERCAPayOrderCancelReason = ERCAPayOrderEndValidity + 1
        ERCAPayOrderCancel = ERCAPayOrderCancelReason + 1
        ERCAPayOrderExternalRef = ERCAPayOrderCancel + 1
        ERCAPayOrderAmount = ERCAPayOrderExternalRef + 1
        ERCAPayOrderClientCode = ERCAPayOrderAmount + 1
        ERCASummonPaymentOrders = ERCAPayOrderClientCode + 1
        ERCAEMail = ERCASummonPaymentOrders + 1
        ERCAELastMilesDate = ERCAEMail + 1
        ERCAEMilesAmount = ERCAELastMilesDate + 1

        'EMAIL
        ERCACommercialMailingAutorized = ERCAEMilesAmount + 1
        ERCAThirdPartMailingAutorized = ERCACommercialMailingAutorized + 1
        ERCAOrderExpiry = ERCAThirdPartMailingAutorized + 1
        'ORDER AMOUNT AND TYPE (024 frmLimit)
        ERCAOrderAmount = ERCAOrderExpiry + 1
        ERCAOrderType = ERCAOrderAmount + 1
    End Enum

    ''' <summary>
    ''' Starts at 1, so a variable left at its default 0 matches none of the three members.
    ''' </summary>
    Public Enum ERefCriteriaType
        ERCTClient = 1
        ERCTOrder = 2
        ERCTPaymentOrder = 3
    End Enum

    ''' <summary>
    ''' Each member is a distinct power of two from 1 to 32, so comparisons combined with Or give a
    ''' unique integer that can be tested with And; the enum is not marked Flags, so ToString shows
    ''' a plain number for combined values.
    ''' </summary>
    Public Enum EComparison
        ECDiff = 1
        ECEgal = 2
        ECGreater = 4
        ECLower = 8
        ECGreaterEgal = 16
        ECLowerEgal = 32
    End Enum

    Public Enum EBooleanValue
        EBVNo = 0
        EBVYes = 1
    End Enum

    Public Enum EDataType
        EDTText = 0
        EDTNum = 1
        EDTDate = 2
        EDTSign = 3
        EDTAmount = 4
        EDTBoolean = 5
        EDTKind = 6
        EDTImageFile = 7
    End Enum

    ''' <summary>
    ''' ELCTFixedValue continues directly after ELCTDayYear 6, so the date-part members occupy the
    ''' contiguous range 0 to 6 and the list-value members 7 to 9.
    ''' </summary>
    Public Enum ELimitCriteriaType
        ELCTDate = 0
        ELCTYear = 1
        ELCTMonth = 2
        ELCTDay = 3
        ELCTMonthYear = 4
        ELCTDayMonth = 5
        ELCTDayYear = 6
        'A list value: fixed, or a list value with another value (024 frmLimit)
        ELCTFixedValue = 7
        ELCTCriteriaValue = 8
        ELCTValueCriteria = 9
    End Enum

    ''' <summary>
    ''' Uses the same numbers as TypSex, man 0 and women 1, so an integer converts between the two
    ''' enums without a lookup.
    ''' </summary>
    Public Enum EKindValue
        EKVMan = 0
        EKVWomen = 1
    End Enum

    ''' <summary>
    ''' Module-level, so there is one value for the whole program; it starts at 0, which is
    ''' EPRClientList, the only member of EPrintReport.
    ''' </summary>
    Public PrintList As EPrintReport

    Public Enum EPrintReport
        EPRClientList = 0
    End Enum

    ''' <summary>
    ''' Starts at 1, so the default 0 is neither ECQOneCard nor ECQMoreCard.
    ''' </summary>
    Public Enum ECardQuantity
        ECQOneCard = 1
        ECQMoreCard = 2
    End Enum

    Public Enum EInfoLabelType
        EILTList = 0
        EILTCashDeskModel = 1
        EILTB2BCustomer = 2
    End Enum


    ''' <summary>
    ''' Chained from ECMSale 0 up to ECMOrderListModel 32; ECMNone sits last but is set explicitly
    ''' to -1, so its position does not affect the chain. Since ECMSale is 0, an unset ECallMode
    ''' variable reads as ECMSale, not ECMNone.
    ''' </summary>
    Public Enum ECallMode
        ECMSale = 0
        ECMSearch = ECallMode.ECMSale + 1
        ECMClient = ECallMode.ECMSearch + 1
        ECMOrder = ECallMode.ECMClient + 1
        ECMFollowup = ECallMode.ECMOrder + 1
        ECMFamily = ECallMode.ECMFollowup + 1
        ECMMailing = ECallMode.ECMFamily + 1
        ECMPaymentOrder = ECallMode.ECMMailing + 1
        ECMOrderArchive = ECallMode.ECMPaymentOrder + 1
        'GESTION DES MILES
        ECMMilesCredit = ECallMode.ECMOrderArchive + 1
        ECMMilesDebit = ECallMode.ECMMilesCredit + 1
        ECMMilesReset = ECallMode.ECMMilesDebit + 1
        ECMMilesAccountOwnerSelection = ECallMode.ECMMilesReset + 1
        'MODES OF 024'S LISTS AND SHEETS (024_SydeLor; names in NAMES.md)
        ECMSelect = ECallMode.ECMMilesAccountOwnerSelection + 1
        ECMCreation = ECallMode.ECMSelect + 1
        ECMWithoutCriteria = ECallMode.ECMCreation + 1
        ECMOnlyOnePayOrd = ECallMode.ECMWithoutCriteria + 1
        ECMCancel = ECallMode.ECMOnlyOnePayOrd + 1
        ECMDisplay = ECallMode.ECMCancel + 1
        ECMModification = ECallMode.ECMDisplay + 1
        ECMDuplication = ECallMode.ECMModification + 1
        ECMProgram = ECallMode.ECMDuplication + 1
        ECMBadge = ECallMode.ECMProgram + 1
        ECMBadgeHisto = ECallMode.ECMBadge + 1
        ECMNewCard = ECallMode.ECMBadgeHisto + 1
        ECMPV = ECallMode.ECMNewCard + 1
        ECMGiftCard = ECallMode.ECMPV + 1
        ECMPartnerCard = ECallMode.ECMGiftCard + 1
        ECMLastRefund = ECallMode.ECMPartnerCard + 1
        ECMList = ECallMode.ECMLastRefund + 1
        ECMReservation = ECallMode.ECMList + 1
        ECMReportCreation = ECallMode.ECMReservation + 1
        ECMOrderListModel = ECallMode.ECMReportCreation + 1
        ECMNone = -1

    End Enum

    ''' <summary>
    ''' Explicit 1 to 3, so 0 is not a valid operation type; EIDClient below likewise has no member
    ''' at 0.
    ''' </summary>
    Public Enum EMileOperationType
        EMOTAuto = 1
        EMOTManual = 2
        EMOTGift = 3
    End Enum

    Public Enum EIDClient
        EIDCCashDesk = 1
        EIDCBadge = EIDClient.EIDCCashDesk + 1
    End Enum

    Public Enum TypSex
        ETypMan = 0
        ETypWoMan = TypSex.ETypMan + 1
    End Enum

    ''' <summary>
    ''' Current is 0 and the others are 2, 4 and 8, leaving 1 unused; because EOWTCurrent is 0 it
    ''' adds nothing when values are combined with Or and can only be tested by equality.
    ''' </summary>
    Public Enum EOrderWorkTable
        EOWTCurrent = 0
        EOWTCancel = 2
        EOWTEdit = 4
        EOWTArchive = 8
    End Enum

    ''' <summary>
    ''' Same layout as EOrderWorkTable for 0, 2, 4 and 8, extended with 16 and 32; value 1 is unused
    ''' here too.
    ''' </summary>
    Public Enum EPaymentOrderWorkTable
        EPOWTCurrent = 0
        EPOWTCancel = 2
        EPOWTEncash = 4
        EPOWTArchive = 8
        EPOWTTransferRefund = 16
        EPOWTTransferTicket = 32
    End Enum

    ''' <summary>
    ''' Chained from EICNone 0 to EICMail 17, so the default of an unset variable is EICNone.
    ''' </summary>
    Public Enum EInfoClient
        EICNone = 0
        EICCode = EICNone + 1
        EICName = EICCode + 1
        EICSurname = EICName + 1
        EICBirthdayDate = EICSurname + 1
        EICNationality = EICBirthdayDate + 1
        EICSex = EICNationality + 1
        EICAddress1 = EICSex + 1
        EICAddress2 = EICAddress1 + 1
        EICAddress3 = EICAddress2 + 1
        EICAddress4 = EICAddress3 + 1
        EICPostCode = EICAddress4 + 1
        EICTown = EICPostCode + 1
        EICCountry = EICTown + 1
        EICPhoto = EICCountry + 1
        EICCardNumber = EICPhoto + 1
        EICValidCardNumber = EICCardNumber + 1
        EICMail = EICValidCardNumber + 1
    End Enum
#End Region

End Module
