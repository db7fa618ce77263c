''' <summary>
''' GData's enums (GData.GDeclaration), for GData and the parts that use it. Values that are
''' stored in GData's tables keep the numbers given here; message domains are those that the
''' classes also write as literals in their Error.Init calls. Spellings that the files write
''' differently point at the names here (009_GData/src/NAMES.md).
''' </summary>
Public Module GDeclaration

    ''' <summary>Message domain of each class of GData (GMMessage.FindMessage(domain, number)).</summary>
    Public Enum EGDDomain
        EGDDGMContractCustomer = 2
        EGDDGMCashier = 4
        EGDDGMTicket = 5
        EGDDGMTicketGroup = 6
        EGDDGMMoreInfo = 7
        EGDDGMPriceGroup = 8
        EGDDGMPlanning = 9
        EGDDGMPrinting = 10
        EGDDGMCashDesk = 11
        EGDDGCompany = 13
        EGDDGCurrency = 15
        EGDDGTax = 16
        EGDDGCustomerType = 19
        EGDDGTicket = 21
        EGDDGTextField = 23
        EGDDGSupport = 26
        EGDDGGroup = 36
        EGDDGGroupType = 37
        EGDDGInfoListItem = 44
        EGDDGPaper = 45
        EGDDGCashDeskType = 62
        EGDDGMPaylaterNoLinearContract = 75
        EGDDGDataPresentation = 77
        EGDDGActionPad = 100
        EGDDGContract
        EGDDGContractCustomer
        EGDDGMActionPad
        EGDDGMPaylaterLinearContract
        EGDDGMPayment
        EGDDGMoreInfo
        EGDDGParamTicket
        EGDDGPaylaterLinearContract
        EGDDGPaylaterNoLinearContract
        EGDDGPaymentType
        EGDDGPeriod
        EGDDGPeriodType
        EGDDGPictureField
        EGDDGPictureLoaded
        EGDDGPrice
        EGDDGPriceGroup
        EGDDGPrinterType
        EGDDGProductType
        EGDDGUnit
        ' Domains of the default data that a new company gets (codes and labels).
        ECNCCashDeskTypeLabel
        ECNCPaymentTypeCode
        ECNCPaymentTypeLabel
        ECNCTCurrencyLabel
        ECNDDefaultData
        ECNDInfoListItemCode
        ECNDInfoListItemLabel
        ' 127: the references of a saved search's Country criterion (SydeLor's frmLimitCriteria keeps the code in its LCType); DB/GMGData.sql ships its rows.
        EGDDRefCriteria
    End Enum

    ''' <summary>GMPrinting's message domain.</summary>
    Public Enum GMessageClassCode
        EMCGData = EGDDomain.EGDDGMPrinting
    End Enum

    Public Enum MessageDomin
        EMDGPrintSupport = 150
        EMDGProductCategory = 151
    End Enum

    ''' <summary>Domain of the messages of a failed ticket search (GMTicket).</summary>
    Public Enum EMErrorMessage
        EMErrorSearchField = 152
    End Enum

    ''' <summary>The kind of data a GDataPresentation presents.</summary>
    Public Enum EDataType
        EDTProduct = 0
        EDTProductCategory = 1
        EDTPriceCategory = 2
        EDTConsumerCategory = 3
        EDTValidityCategory = 4
        EDTPayment = 5
        EDTPaymentMode = 6
        EDTSaleProfile = 7
        EDTB2BCustomer = 8
    End Enum

    ''' <summary>Type column of LocalizedLabel: the kind of object a label belongs to.</summary>
    Public Enum ELocalizationObjectType
        ECompany = 0
        ECustomerType = 1
        EInfoListItem = 2
        EMoreInfo = 3
        EPriceGroup = 4
        EProductType = 5
        ETicket = 6
        EUnit = 7
        EValidity = 8
    End Enum

    Public Enum ECalendarType
        ECATNone = 0
        ECATSale = 1
        ECATPrice = 2
        ECATActivity = 3
        ECATShow = 4
        ECATDayCode = 5
    End Enum

    ''' <summary>Language column of LocalizedLabel.</summary>
    Public Enum EListLanguage
        fr = 0
        en = 1
        de = 2
        it = 3
        es = 4
        pt = 5
        da = 6
    End Enum

    ''' <summary>Countries of the info list COUNT (GCompany): the code is the member name.</summary>
    Public Enum CountryCodeEnum
        FR = 0
        GB = 1
        DE = 2
        IT = 3
        ES = 4
        PT = 5
        DK = 6
    End Enum

    Public Enum EMoreInfoType
        EMITNone = 0
        EMITText = 1
        EMITInteger = 2
        EMITLong = 3
        EMITUlong = 4
        EMITDate = 5
        EMITDateTime = 6
        EMITBoolean = 7
        EMITList = 8
        EMITPhoto = 9
        EMITShow = 10
    End Enum

    Public Enum EMoreInfoProcess
        EMIPNone = 0
    End Enum

    Public Enum ERepresentation
        ERName = 0
        ERCodeName = 1
        ERNameCode = 2
    End Enum

    Public Enum ELinkTicketType
        ELTTMandatory = 0
        ELTTRecommended = 1
    End Enum

    Public Enum ETicketPaylaterContractType
        ETPCTNone = 0
        ETPCTLinear = 1
        ETPCTNoLinear = 2
    End Enum

    ''' <summary>Type column of InfoList: EDefault for an ordinary list, else the system list it is.</summary>
    Public Enum EInfoListType
        EDefault = 0
        ESysClientType = 1
        ESysContractCustomerType = 2
        ESysCountryCode = 3
        ESysNationality = 4
        ESysBillingPeriod = 5
        ESysDateOfPayment = 6
        ESysDateOfPaymentType = 7
        ESysSaleDiscount = 8
    End Enum

    ''' <summary>InfoType of the info list items that hold the order statuses: tmpInfoLabel's list rows, as DallaBex copies them (EILTList).</summary>
    Public Enum EInfoListMenbers
        EILOrderStatus = 0
    End Enum

    ''' <summary>PFType column of the ticket/printing format links: a sale or a cancel format.</summary>
    Public Enum EPFType
        EPFTSale = 0
        EPFTCancel = 1
    End Enum

    ''' <summary>SupportType column of the ticket/support links.</summary>
    Public Enum ETicketSupportType
        ETSTPrintSupport = 0
        ETSTCancelSupport = 1
    End Enum

    ''' <summary>TFunction column of Transmission: what a desk takes from its master.</summary>
    Public Enum ETransmissionDirection
        ETDPlanning = 0
        ETDexport = 1
    End Enum

    Public Enum EContractCUType
        ECCUTNone = 0
        ECCUTContract = 1
        ECCUTBlockContract = 2
        ECCUTRideContract = 3
        ECCUTBedDayContract = 4
        ECCUTReservationContract = 5
        ECCUTCommContract = 6
    End Enum

    Public Enum ETicketPermissionType
        ETPTNone = 0
        ETPTHour = 1
    End Enum

    ''' <summary>Reference unit of a duration, in the order GGData.UnitRefInterval lists them.</summary>
    Public Enum ERefUnit
        ERUNone = 0
        ERUSecond = 1
        ERUMinute = 2
        ERUHour = 3
        ERUDay = 4
        ERUWeek = 5
        ERUMonth = 6
        ERUYear = 7
    End Enum

    Public Enum ETicketPriceMode
        ETPMNone = 0
        ETPMAutomaticPrice = 1
        ETPMManualUnit = 2
    End Enum

    Public Enum ECurrencyType
        ECTNone = 0
        ECTIn = 1
    End Enum

    Public Enum EPriceGroupType
        EPGTNone = 0
        EPGDescribed = 1
        EPGDiscount = 2
        EPGTSupplier = 3
        EPGTCompanyAndSupplier = 4
    End Enum

    Public Enum EDeliveryNoteProperties
        EDNPNone = 0
    End Enum

    Public Enum EValidityDateMode
        EVDMNone = 0
        EVDMTicket = 1
        EVDMUnit = 2
        EVDMFixedDate = 3
    End Enum

    Public Enum ERetrainingType
        ERTTicket = 0
    End Enum

    Public Enum ERoundMode
        ERMAsymetric = 0
    End Enum

    ''' <summary>The group types of GroupType (GGData.GetGroupTypeCode gives each its code).</summary>
    Public Enum EGroupTypeCode
        EGTCCOMPT = 0
        EGTCGEO = 1
        EGTCSTAT = 2
        EGTCTYPE = 3
        EGTCTARIF = 4
        EGTCBED = 5
        EGTCInvoice = 6
        EGTCSector = 7
        EGTCBlock = 8
        EGTCReservation = 9
        EGTCCommission = 10
        EGTCReloading = 11
        EGTCPayLater = 12
        EGTCLoyalMileDeb = 13
        EGTCContingent = 14
    End Enum

    Public Enum ESaleValidityRule
        ESVRStart = 0
    End Enum

    ''' <summary>GCompany.B2BOrderBy: the order of the contract customer lists.</summary>
    Public Enum EOrderContractCustomer
        EOCCCode = 0
        ECCName = 1
    End Enum

    ''' <summary>ItemType of SiteProfileItem: the database an item describes.</summary>
    Public Enum EDatabaseDescriptor
        EDDDallaBex = 1
        DATABASE_AUDITG = 2
        DATABASE_MAG = 3
    End Enum

    ''' <summary>DatabaseType of SiteProfileItem: the two kinds the code knows.</summary>
    Public Enum EProfileItemDatabaseType
        EPIDTAccess = 0
        EPIDTSQLServer = 1
    End Enum

    ''' <summary>Code of the information a printed field shows (TextField.InfoCode, GRefInfo).</summary>
    Public Enum EInfoCode
        EICNone = 0
        EICAccountingDate
        EICAdditionalControlBarCode
        EICAmount
        EICAmountEUROWithTVA
        EICAmountEUROWithoutTVA
        EICAmountWithTVA
        EICAmountWithoutSymbol
        EICAmountWithoutTVA
        EICB2BAddress1
        EICB2BAddress2
        EICB2BAddress3
        EICB2BCity
        EICB2BCountry
        EICB2BZipCode
        EICB2CAddress1
        EICB2CAddress2
        EICB2CAddress3
        EICB2CAddress4
        EICB2CBirthDate
        EICB2CCity
        EICB2CCountry
        EICB2CNationality
        EICB2CTitle
        EICB2CZipCode
        EICBarCodeAlrilia
        EICCardGroupLabel
        EICCashDeskCode
        EICCashDeskLabel
        EICCashDeskModelCode
        EICCashDeskModelLabel
        EICClientCode
        EICClientGuaranteeToEdit
        EICClientGuaranteeTypeToEdit
        EICClientName
        EICClientSurname
        EICClientTypeListToEdit
        EICCompanyCode
        EICCompanyName
        EICContractCusTomerCode
        EICContractCustomerName
        EICCurPaymentAmount
        EICCurrentDate
        EICCurrentHour
        EICCustomerType
        EICCustomerTypeLabel
        EICDayCode
        EICDiscountRate
        EICEndSeasonDate
        EICEuroTicketPrice
        EICLoyaltyCardCreation
        EICLoyaltyCardDelivery
        EICLoyaltyCardExpiration
        EICLoyaltyContractCode
        EICLoyaltyContractLabel
        EICMainTicket
        EICNumCard
        EICNumControlTicket
        EICNumMainControlTicket
        EICNumTicket
        EICOperationDate
        EICOrderNumber
        EICPaymentAmount
        EICPaymentType
        EICPhotoClient
        EICPriceGroupCode
        EICPriceGroupLabel
        EICPrintingDate
        EICProductTypeLabel
        EICProductUnitPriceTaxAmount
        EICProductUnitPriceTaxFree
        EICProductUnitPriceTaxIncluded
        EICProductUnitPriceWithoutSymbol
        EICQuantityWithTVA
        EICQuantityWithoutTVA
        EICSaleQuantity
        EICSiretCode
        EICStartSeasonDate
        EICStartValidityDate
        EICStopValidityDate
        EICSubTotalTaxAmount
        EICSubTotalTaxAmountEURO
        EICTax
        EICTaxRate
        EICTicketCode
        EICTicketLabel
        EICTicketNumberCashierCashDeskModel
        EICTicketTaxRate
        EICTicketType
        EICTicketWithTVA
        EICTicketWithoutTVA
        EICTransactionAmount
        EICTransactionAmountEURO
        EICUnitLabel
        EICUnitTicket
        EICUpid
        EICUseTicket
        EICUserCode
        EICUserName
        EICValidity
        EICValidityLabel
        EICVoucher
    End Enum

    ''' <summary>How the value of an info code is formatted (GRefInfo).</summary>
    Public Enum ERefInfoType
        ERITText = 0
        ERITNumber = 1
        ERITReal = 2
        ERITDate = 3
        ERITBarCode = 4
        ERITPhoto = 5
    End Enum

    Public Enum ETicketInfoType
        ETITNone = 0
    End Enum

    Public Enum ETextFieldInfoType
        ETFITNone = 0
    End Enum

    ''' <summary>OPOSUsage column of a printing format.</summary>
    Public Enum EOPOSUsage
        ENoUsage = 0
        EPaper = 1
        EBarCode = 2
        EKeycard = 3
    End Enum

    Public Enum EFieldULCase
        EFULCUpper = 0
        EFULCLower = 1
    End Enum

    Public Enum EFieldStyle
        EFSNone = 0
    End Enum

    Public Enum EFieldDisplayFormat
        EFDFNone = 0
    End Enum

    Public Enum EPictureFormat
        EPFNone = 0
    End Enum

    Public Enum ERecordStatus
        ERSCreated = 0
    End Enum

    Public Enum EStatus
        EStarted = 0
        EVALID = 1
    End Enum

    Public Enum EAutomatDisplayMode
        ThreeScreen = 0
    End Enum

    ''' <summary>BadgeHisto.CardType: no card, a miles card, a card linked to a miles owner.</summary>
    Public Enum ECardType
        ECardNoType = 0
        CT_MILE = 1
        ECTLink = 2
    End Enum

    ''' <summary>Usage of a ticket code on a sale line.</summary>
    Public Enum ETicketCodeUsage
        PersonalPhoto = 1
    End Enum

End Module
