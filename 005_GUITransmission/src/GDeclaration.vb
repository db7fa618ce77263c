' Defines shared constants and numbered enumerations: company-code keys, three model code strings,
' a user-model limit, and enums for label models, reception windows, import and window types and
' UI data domains. Because it is a Module, its members can be used anywhere in the project without
' qualification. It has no state and no methods, so no call order applies.
Imports Torvozo.Internationalization

Module GDeclaration

    ''' <summary>
    ''' Each company-code constant has its own name as its value, so the key string and the
    ''' identifier always match.
    ''' </summary>
    Public Const SENDERCOMPANYCODE As String = "SENDERCOMPANYCODE"
    Public Const RECEIVERCOMPANYCODE As String = "RECEIVERCOMPANYCODE"

    ''' <summary>
    ''' Each model code is "#" followed by four uppercase letters.
    ''' </summary>
    Public Const MODEL_CASHSTATE As String = "#CASH"
    Public Const MODEL_PARTACCOUNT As String = "#COMP"
    Public Const MODEL_PARTINVOICE As String = "#FACT"

    ' Maximal number of user models
    Public Const MAX_USER_MODELS As Short = 19

    ''' <summary>
    ''' None is -1 and no member is 0, so an unassigned ELabelModel variable defaults to 0, which
    ''' matches no named member.
    ''' </summary>
    Public Enum ELabelModel
        None = -1
        ELModelGD = 1
        ELModelGArticle = 2
        ELModelPhotoControl = 3
        ELModelClient = 4
        ELModelClientAndPhotos = 5
        ELModelSupervision = 6
        ELCashStates = 7
        ELModelPhotoInfoComp = 8
        ELModelPartAccount = 9
        ELModelPartInvoice = 10
        ELModelPartGD = 11
        ELModelPartCustom = 12
        ELModelDeviceConfig = 13
        ELModelSaleConfig = 14
        ELModelSuperv_SkiBadge = 15
    End Enum

    ''' <summary>
    ''' Values run 0 to 3 without gaps, so an unassigned variable defaults to ERWGeneralData.
    ''' </summary>
    Public Enum EReceptWindow
        ERWGeneralData = 0
        ERWAccountingData = 1
        ERWSaleConfig = 2
        ERWDeviceConfig = 3
    End Enum

    ''' <summary>
    ''' Both type enums start at 0, so their defaults are ETYDisk and ETWDisk.
    ''' </summary>
    Public Enum ETypeImport
        ETYDisk = 0
        ETYlocal = 1
        ETYDirect = 2
    End Enum

    Public Enum ETypeWindow
        ETWDisk = 0
        ETWModem = 1
        ETWNetwork = 2
    End Enum

    ''' <summary>The state that frmImport shows in the status bar while it unpacks (GUI.GStatusBar.State): 1, the ready state, as the other windows pass it.</summary>
    Public Enum EGDDDFGD
        EGD = 1
    End Enum

#Region "UI Data Domains"

    ''' <summary>
    ''' The numbering skips 11 and starts at 1, so casting 11 or 0 to this enum gives a value with
    ''' no name.
    ''' </summary>
    Public Enum EUIDataDomain
        EUIDDUITransmission = 1
        EUIDDConnect = 2
        EUIDDECurrentConfig = 3
        EUIDDConfig = 4
        EUIDDConfigDetail = 5
        EUIDDSendingAD = 6
        EUIDDDurationLabel = 7
        EUIDDDateTransmission = 8
        EUIDDSendingDeviceConfig = 9
        EUIDDSendingSaleConfig = 10
        EUIDDReception = 12
        EUIDDOverwrite = 13
        EUIDDWait = 14
        EUIDDModemState = 15
        EUIDDModemRas = 16
        EUIDDReportConfig = 17
        EUIDDExport = 18
        EUIDDImport = 19
        EUIDDSendingExport = 20
        EUIDDSendingMulti = 21
        EUIDDTrans = 22
        EUIDDPlanning = 23
        EUIDDLog = 24
        EUIDDBatch = 25
        EUIDDMSendAD = 26
        EUIDDPartDate = 27
        EUIDDMSendPartCust = 28
        EUIDDAccountingExport = 29
        EUIDDAccountingImport = 30
        EUIDDInvoicingExport = 31
        EUIDDInvoicingImport = 32
        EUIDDMSendPI = 33
        EUIDDMSendPA = 34
        EUIDDMRecvPA = 35
        EUIDDMRecvPI = 36
        EUIDDModels = 37
    End Enum

#End Region

End Module
