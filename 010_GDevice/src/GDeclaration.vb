''' <summary>
''' GDevice's enums. Values that are stored (GDevice.ini, GDevice.MDB, GData's tables) or sent to a
''' driver keep the numbers given here.
''' </summary>
Public Module GDeclaration

    ''' <summary>Whether a company/support mapping prints a ticket or cancels one.</summary>
    Public Enum SupportTypeEnum
        EPrintSupport = 0
        ECancelSupport = 1
    End Enum

    ''' <summary>Tray or path of a printer/coder that a support is taken from (GDevice.ini "printer,source").</summary>
    Public Enum EPaperSource
        EPSNone = 0
        STANDARD = 1
        LEPORELLO1 = 2
        LEPORELLO2 = 3
        LEPORELLO_MV = 4
        CO_LEPORELLO = 5
        STACK1 = 6
        STACK2 = 7
        STACK3 = 8
        STACKERALLBACK = 9
        FRONTSTACKER = 10
        SAFEBUFFER = 11
        STACKERREJECT = 12
        STACKERREJECT1 = 13
        STACKERREJECT2 = 14
        STACKERREJECTALL = 15
        CO_STACKERALLBACK = 16
        BAG = 17
        FRONT = 18
        ALLSTACK = 19
        ePrintedCardProductionList = 20
    End Enum

    ''' <summary>
    ''' State of a print request. A driver may start a job only on Eready (4); after a ticket,
    ''' Eok (8) counts as ready again (014 GGIER512.Edit).
    ''' </summary>
    Public Enum ERequestStatus
        eBeforeProcess = 0
        eProcessing = 1
        Eprinting = 2
        Epause = 3
        Eready = 4
        EprintingError = 5
        Eink = 6
        EProgrammationError = 7
        Eok = 8
    End Enum

    Public Enum ERequestType
        eGTSKBadgeOnClient = 1
    End Enum

    Public Enum EPrinterType
        EPTNone = 0
        A4 = 1
        Other = 2
        EPrinterKeyDetector = 3
        EPrinterTorvoZoReader = 4
        EPrinterTorvoZoReaderV2 = 5
        EPrinterTorvoZoReaderV3 = 6
        EPFailure = 255
    End Enum

    ''' <summary>A picture file format a printer takes (GGDevice.ConvertPicture).</summary>
    Public Enum EPictureFormat
        ePCX = 0
    End Enum

    Public Enum EPictureType
        EPictureTypeBmpColor = 0
        EPictureTypeBmpNB = 1
    End Enum

    ''' <summary>Chip of a card or ticket: the number before the first "-" of a serial number.</summary>
    Public Enum EChipType
        eInvisibleInterleaved2Of5 = 1
        eRF_Flexspace = 2
        eRF_ChipV4150Keycard = 3
        eRF_ChipV4150SwatchAccess = 4
        ChipV4150ISO = 5
        KeycardIsoCombiLegic = 6
        KEY_CARD_ECO_DUAL = 7
        KEY_TICKET_ISO_DUAL = 8
        ISO_Dual = 9
        GEM_C240 = 10
    End Enum

    ''' <summary>Kind of a field of a print request (GRField.FieldType).</summary>
    Public Enum EFieldType
        eString = 0
        EFTNumText = 1
        eExpirationDate = 2
        eCreationDate = 3
        EFTPicture = 4
        EFTPictureClient = 5
        eLogo = 6
        EFTBarCode = 7
        EFTBarCodeSerialNumber = 8
        eSerialNumber = 9
        eDay = 10
        eMonth = 11
        eYear = 12
        eMemorizeString = 13
        ePermissionSerialNumber = 14
    End Enum

    Public Enum EFieldWritingDirection
        EFWD_DIRECTION_IN_LINE = 0
        EFWDParallel = 1
        EFWDMirrorVertical = 2
    End Enum

    Public Enum EBarCodeStyle
        EBS_FRESCO_CLASSIC = 0
    End Enum

    Public Enum EBarCodeFormat
        EBCF_NUM_9 = 1
        EBCF_NUM_11_MULTIREC = 2
        EBCF_NUM_15_MULTIREC = 4
    End Enum

    Public Enum EBarCodeInfoCode
        EBCIC_Ticket_Code = 1
        EBCIC_Card_Number_Barcode = 2
        EBCIC_SerialNumberVariable = 3
    End Enum

    Public Enum EDisplayType
        EDTNone = 0
    End Enum

    ''' <summary>What frmWaitForTicket asks the operator to do.</summary>
    Public Enum WaitForTicketModeEnum
        PutKeycard = 1
        InsertTicket = 2
    End Enum
End Module
