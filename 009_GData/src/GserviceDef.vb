' Defines a fixed catalogue of services and keeps the Service and ProfileService tables in step
' with it. GetAllServices builds one GServiceDef per service, holding a code, a flag string, a
' label enum value and a bitmask of cash-desk-type profiles. AddAllServices runs AddService on
' each definition. AddService either inserts the Service row and its CashDeskType links, or only
' rewrites the existing row with a freshly looked-up label. Repair first deletes all CashDeskType
' links, then purges services whose codes are not in the catalogue, relinks the known ones and
' inserts the missing ones. AddAllCashDeskTypeProfileServices turns the bitmask into
' ProfileService rows, one row per set bit from 1 to 32.
Option Strict On
Option Explicit On
Imports GBasic
Imports GBasicCS

''' <summary>
''' Each instance is one read-only service definition. The constructor is private, so instances
''' exist only through GetAllServices, and outside code works through the shared members
''' AddAllServices, Repair and GetAllServices.
''' </summary>
Friend Class GServiceDef
    ''' <summary>
    ''' Service code. Repair keys its dictionary on it, and it is the value written to and matched
    ''' against Service.Code and ProfileService.Service_Code, so it must be unique across
    ''' GetAllServices.
    ''' </summary>
    Private _code As String
    ReadOnly Property Code() As String
        Get
            Code = _code
        End Get
    End Property

    ''' <summary>
    ''' Flag string copied as-is into GSafe.GService.Flag. This class never parses or compares it;
    ''' it only stores and forwards it.
    ''' </summary>
    Private _flag As String
    ReadOnly Property Flag() As String
        Get
            Flag = _flag
        End Get
    End Property

    ''' <summary>
    ''' Label enum value. AddService passes it to FindMessage to get the text stored as the
    ''' service's Label.
    ''' </summary>
    Private _numLabel As EServiceLabel
    ''' <summary>
    ''' Private because only AddService reads the label selection.
    ''' </summary>
    Private ReadOnly Property NumLabel() As EServiceLabel
        Get
            NumLabel = _numLabel
        End Get
    End Property

    ''' <summary>
    ''' Bitmask of the cash-desk-type profiles that get a ProfileService row for this service.
    ''' AddAllCashDeskTypeProfileServices reads bits 1, 2, 4, 8, 16 and 32; higher bits have no
    ''' effect.
    ''' </summary>
    Private _cdtauthorization As Integer
    ReadOnly Property CDTAuthorization() As Integer
        Get
            CDTAuthorization = _cdtauthorization
        End Get
    End Property

    ''' <summary>
    ''' Label identifiers that AddService hands to FindMessage. The numeric value is what gets
    ''' passed, so renumbering an existing member changes the label text fetched for every service
    ''' that uses it. Several definitions share one member, notably ESLUpdate.
    ''' </summary>
    Private Enum EServiceLabel
        ESLUpdate = 0
        ESLGeneralData = 1
        ESLCompany = 2
        ESLUser = 3
        ESLPriceCalendar = 4
        ESLSaleCalendar = 5
        ESLActivityCalendar = 6
        ESLDayCodeCalendar = 7
        ESLWeatherCalendar = 8
        ESLTax = 9
        ESLCurrency = 10
        ESLRate = 11
        ESLPaymentType = 12
        ESLConfiguration = 13
        ESLCashDesk = 14
        ESLCashDeskModel = 15
        ESLProductType = 16
        ESLCustomerType = 17
        ESLUnit = 18
        ESLInfoList = 19
        ESLMoreInfo = 20
        ESLTicket = 21
        ESLPackage = 22
        ESLTicketGroup = 23
        ESLPriceGroup = 24
        ESLParamTicket = 25
        ESLSupport = 26
        ESLBackground = 27
        ESLPrintingFormat = 28
        ESLReceipt = 29
        ESLDuplicata = 30
        ESLContractCustomer = 31
        ESLStandardContract = 32
        ESLBlockContract = 33
        ESLAdvert = 34
        ESLPaper = 35
        ESLStock = 36
        ESLBedContract = 37
        ESLProfile = 38
        ESLSale = 39
        ESLSaleConfiguration = 40
        ESLCashDeskModelConfigurationUpd = 41
        ESLUserConfigurationUpd = 42
        ESLCashDeskConfigurationUpd = 43
        ESLCancel = 44
        ESLValidityDate = 45
        ESLSalePriceGroup = 46
        ESLSaleToContractCustomer = 47
        ESLSaleToOtherCompany = 48
        ESLAdjustPayment = 49
        ESLAdjustContractCustomer = 50
        ESLDeviceConfiguration = 51
        ESLDistantPrinter = 52
        ESLAccount = 53
        ESLLoadUnLoad = 54
        ESLReportAcc = 55
        ESLReportStat = 56
        ESLReportMon = 57
        ESLTransmission = 58
        ESLTransConfiguration = 59
        ESLSendGD = 60
        ESLSendAD = 61
        ESLSendSale = 62
        ESLSendDevice = 63
        ESLReceptGD = 64
        ESLReceptAD = 65
        ESLReceptSale = 66
        ESLReceptDevice = 67
        ESLFacturation = 68
        ESLAdjustment = 69
        ESLAdjSubstractSale = 70
        ESLAdjSubstractCancel = 71
        ESLCardsManagement = 72
        ESLContreMarque = 73
        ''' <summary>
        ''' The numbering skips 74; no member has that value.
        ''' </summary>
        ESLCardSystem = 75
        ESLClubCard = 76
        ESLContractType = 77
        ESLActionCard = 78
        ESLHobbiesCard = 79
        ESLPrivateCardG7Magcard = 80
        ESLSkiTime = 81
        ESLWaitTime = 82
        ESLPictureLoaded = 83
        ESLBedDayContract = 84
        ESLFidelity = 85
        ESGResource = 86
        ESFStandartContract = 87
        ESFBlockContract = 88
        ESFSectorContract = 89
        ESFBedDayContract = 90
        ESFInvoiceUpd = 91
        ESFInvoice = 92
        ESFPayment = 93
        ESFPaymentUpd = 94
        ESFCredit = 95
        ESFCreditUpd = 96
        ESFFollowup = 97
        ESFConfig = 98
        ESFConfigUpd = 99
        ESFAdjustment = 100
        ESFAdjustmentUpd = 101
        ESSReport = 102
        ESSRCashState = 103
        ESSRSaleBook = 104
        ESSRTermBook = 105
        ESSRCancelBook = 106
        ESSRFreeBook = 107
        ESSRPaymentList = 108
        ESSRTermList = 109
        ESSRBalance = 110
        ESAdjUpdateDate = 111
        ESLUpdateMoreInfo = 112
        ESLReservationContract = 113
        ESLScrubCashDesk = 114
        ESControlData = 115
        ESCDCompany = 116
        ESCDCompanyUpd = 117
        ESCDACSkiCustomerType = 118
        ESCDACSkiCustomerTypeUpd = 119
        ESCDACSkiValidity = 120
        ESCDACSkivalidityUpd = 121
        ESCDACSkiCustomerTypeLink = 122
        ESCDACSkiCustomerTypeLinkUpd = 123
        ESCDACSkiValidityLink = 124
        ESCDACSkiValidityLinkUpd = 125
        ESCDACSkiTicket = 126
        ESCDACSkiActualization = 127
        ESSNegativeTariff = 128
        ESFPeriod = 129
        ESFReservation = 130
        ESLCommContract = 131
        ESCLientManagement = 132
        ESCMUpdate = 133
        ESCMUpdateCode = 134
        ESLSendArticle = 135
        ESLReceptArticle = 136
        ESLArticle = 137
        ESLArticleUpdate = 138
        ESRental = 139
        ESRUpdateConfig = 140
        ESRUpdatePrice = 141
        ESRFollow = 142
        ESLLinkTicketQuantity = 143
        ESLLinkTicketManualPrice = 144
        ESCDACSkiTicketUpd = 145
        ESFAdjAccount = 146
        ESSRHistoryBook = 147
        ESAccessSupervisor = 148
        ESASConfig = 149
        ESASNetwork = 150
        ESASNetworkUpd = 151
        ESASEquipment = 152
        ESASEquipmentUpd = 153
        ESASLane = 154
        ESASLaneUpd = 155
        ESASGate = 156
        ESASGateUpd = 157
        ESASSector = 158
        ESASSectorUpd = 159
        ESASEventType = 160
        ESASEventTypeUpd = 161
        ESASEvent = 162
        ESASEventUpd = 163
        ESASSupervision = 164
        ESASSupervisionActivation = 165
        ESASSupervisionDeactivation = 166
        ESASSupervisionReset = 167
        ESASSupervisionControl = 168
        ESLImport = 169
        ESLExport = 170

        ESExport = 171
        ESEUpdate = 172
        ESLTransmissionPlanning = 173
        ESLTransmissionUseUserModels = 174
        ESLSendPhoto = 175
        ESLRecvPhoto = 176
        ESLSendClient = 177
        ESLRecvClient = 178
        ESLSendClientAndPhoto = 179
        ESLRecvClientAndPhoto = 180
        ESSEraseRecycle = 181
        ESSDeposit = 182
        ESFSectorContractAdjust = 183
        ESLSendSupervFiles = 184
        ESOrder = 185
        ESOCreateUpdateTicket = 186
        ESOEditTicket = 187

        ESOCreateUpdatePayment = 188
        ESOEncashPayment = 189
        ESOArchive = 190
        ''' <summary>
        ''' The numbering skips 191; no member has that value.
        ''' </summary>
        ESSAutoPrint = 192
        ESLShowCalendar = 193
        ESHS2Control = 194
        ESHS2Config = 195
        ESHS2Data = 196
        ESHS2DataRefresh = 197
        ESHS2ConfigUpdate = 198
        ESLAccountingPartExport = 199

        ESLInvoicingPartExport = 200
        ESLAccountingPartImport = 201
        ESLInvoicingPartImport = 202
        ESLIban = 203
        ESCustomerRelationshipManagement = 204
        ESFamily = 205
        ESLPrivateCardG7Keycard = 206
        ESLLoyaltyCardG7Barcode = 207
        ESLLoyaltyCardG7Keycard = 208
        ESLSTGMLoyaltyCard = 209
        ESCRMConfig = 210
        ESCMUpdateLoyalty = 211
        ESLValidityDateOutOfSeason = 212
        ESLSEPCreateCard = 213
        ESLSEPReloadCard = 214
        ESODeleteOrder = 215

        ESODeletePayment = 216
        ESImport = 217
        ESIUpdate = 218
        ESLFreeTimeCard = 219
        ESSFreeTimeSpecialOp = 220
        ESSFreeTimeAddOn = 221
        ESSFreeTimeRepayment = 222
        ESCMBlockCard = 223
        ESCMCloneCard = 224
        ESSMoneticCard = 225
        ESSChangeAccountDate = 226
        ESAValidateDay = 227

        ESSRefund = 228
        ESASRide = 229
        ESASRideUpd = 230
        ESFRideContract = 231
        ESRRental = 232
        ESRRentalUpdate = 233
        ESRRentalDelete = 234
        ESLPrivateCardG7Barcode = 235
        ESLIEI = 236
        ESLIEIUpdate = 237
        ESLIEIPublishing = 238
        ESLIEISaleGeneration = 239

        ESSCancelByCard = 240
        ESLSTK = 241
        ESLSTKUpdate = 242
        ESLSTKAdjust = 243
        ESLSTKConsolid = 244
        ESSRefundPartial = 245
        ESSDuplicateOnDemand = 246
        ESLNewCashDesk = 247
        ESSRRecycledDataCarriers = 248
        ESSRDefects = 249
        ESOMassOrders = 250
        ESLVirtualDTAPrinter = 251
        ESGDExternalInventory = 252
        ESDTAControl = 253
        ESGDSupportType = 254

        ESLPaylaterLinear = 255
        ESLPaylaterNoLinear = 256
        ESSPaylater = 257
        ESSRecyclePermission = 258
        ESCMDeleteCard = 259
        ESCashDeskInventory = 260
        ESCDIDataPresentation = 261
        ESCDIActionPad = 262
        ESCDIPreference = 263
        ESSManualCashDrawer = 264
        ESSBlockUnblock = 265
        ESLMilesCard = 266
        ESLSiteProfile = 267
        ESCMManualMilesManagement = 268
        ESCMMMReset = 269
        ESSTQuota = 270
        ESSTQuotaUpdate = 271
        ESCMMMCreditDebit = 272
        ESCDICashDeskCustomize = 273
        ESLSEPChangeMilesContract = 274
        ESCDOcc = 275
        ESFDunningLetter = 276
        ESSUnblock = 277
        ESSRAttribute = 278
        ESLDeviceConfigurationUpd = 279
    End Enum

    ''' <summary>
    ''' Stores the four values as given, with no check of code uniqueness or mask range. It is
    ''' private so that only GetAllServices creates definitions.
    ''' </summary>
    Private Sub New(ByVal code As String, ByVal flag As String, ByVal numLabel As EServiceLabel, ByVal cdtauthorization As Integer)
        MyBase.New()
        _code = code
        _flag = flag
        _numLabel = numLabel
        _cdtauthorization = cdtauthorization
    End Sub
    ''' <summary>
    ''' Writes this definition to the Service table through a GSafe.GService object and, in AddNew
    ''' mode, adds its CashDeskType profile links. Returns False as soon as a database step fails
    ''' and True otherwise.
    ''' </summary>
    Private Function AddService(ByVal mode As CreateServiceModeEnum) As Boolean
        Dim service As GSafe.GService = New GSafe.GService
        service.Code.Value = Me.Code
        service.Flag.Value = Me.Flag
        ' The label text is looked up at call time, so running again with UpdateLabelOnly
        ' refreshes the stored labels after the message texts change. For example, SGDTax passes
        ' ESLTax, whose value is 9.
        service.Label.Value = GGlobal.MMessage.FindMessage(59, NumLabel)

        ' UpdateLabelOnly writes the newly built code, flag and label over the existing row and
        ' returns Update's result directly. Profile links are not touched in this mode.
        If mode = CreateServiceModeEnum.UpdateLabelOnly Then
            Return service.Update()
        End If
        ' If the insert fails, no profile links are attempted, so this path never creates
        ' ProfileService rows without the Service row.
        If service.AddNew() = False Then Return False

        ' Reached only after a successful insert. The overall result is then the result of the
        ' profile inserts.
        Return AddAllCashDeskTypeProfileServices()
    End Function

    ''' <summary>
    ''' Inserts one ProfileService row per set bit of CDTAuthorization, in bit order, and returns
    ''' False at the first failed insert; rows already inserted for earlier bits stay. Example: 53 =
    ''' 32+16+4+1 gives 0-CEN, 2-INT, 4-CDK and 5-SMC. A mask of 0 inserts nothing and returns True.
    ''' Repair calls this only after deleting every CashDeskType row, so the rows are recreated
    ''' rather than doubled.
    ''' </summary>
    Private Function AddAllCashDeskTypeProfileServices() As Boolean
        ' AndAlso short-circuits, so the insert runs only when the bit is set. The whole condition
        ' is True only when the bit is set and the insert failed.
        If (Me.CDTAuthorization And 1) = 1 AndAlso AddCashDeskTypeProfileService("0-CEN") = False Then Return False
        If (Me.CDTAuthorization And 2) = 2 AndAlso AddCashDeskTypeProfileService("1-AUX") = False Then Return False
        If (Me.CDTAuthorization And 4) = 4 AndAlso AddCashDeskTypeProfileService("2-INT") = False Then Return False
        If (Me.CDTAuthorization And 8) = 8 AndAlso AddCashDeskTypeProfileService("3-AIC") = False Then Return False
        If (Me.CDTAuthorization And 16) = 16 AndAlso AddCashDeskTypeProfileService("4-CDK") = False Then Return False
        ' 32 is the highest bit checked; a mask of 64 alone would add no rows.
        If (Me.CDTAuthorization And 32) = 32 AndAlso AddCashDeskTypeProfileService("5-SMC") = False Then Return False

        ' Every set bit was inserted, or no bit was set.
        Return True
    End Function

    ''' <summary>
    ''' Builds one INSERT into ProfileService using company code CashDeskType, the given profile
    ''' code and this service's Code, and returns ExecuteQuery's result.
    ''' </summary>
    Private Function AddCashDeskTypeProfileService(ByVal profileCode As String) As Boolean
        Dim request As String = ("INSERT INTO ProfileService (Profile_CompanyCode, Profile_Code, Service_Code)")
        ' The three values follow the column list in order: company code, profile code, then
        ' service code. Each value goes through VBtoSQL before concatenation.
        request = request + "VALUES (" + GBasic.GBString.VBtoSQL("CashDeskType")
        request = request + ", " + GBasic.GBString.VBtoSQL(profileCode)
        request = request + ", " + GBasic.GBString.VBtoSQL(Me.Code) + ")"
        ' Nothing checks for an existing row first, so calling this twice for the same profile and
        ' service sends the same row twice. Repair relies on clearing all CashDeskType rows
        ' beforehand.
        Return GSafeGSGlobal_definst.GSA.ExecuteQuery(request)
    End Function


    'List all services and add it to database
    Friend Enum CreateServiceModeEnum
        ''' <summary>
        ''' AddNew inserts the service and its CashDeskType profile links. UpdateLabelOnly only
        ''' rewrites the existing Service row's code, flag and label.
        ''' </summary>
        AddNew = 0
        UpdateLabelOnly = 1
    End Enum
    ''' <summary>
    ''' Applies AddService in the given mode to every definition, in GetAllServices order. The
    ''' Boolean each call returns is not inspected, so the loop covers all definitions whatever the
    ''' outcome of any single one, and the caller gets no result.
    ''' </summary>
    Public Shared Sub AddAllServices(ByVal mode As CreateServiceModeEnum)
        Dim service As GServiceDef
        For Each service In GetAllServices()
            ' The mode is passed unchanged, so one call either inserts everything or relabels
            ' everything; one call cannot mix the two.
            service.AddService(mode)
        Next
    End Sub
    ''' <summary>
    ''' Brings the Service and ProfileService tables in line with GetAllServices. The order matters:
    ''' CashDeskType links are deleted first, then unknown service codes are purged, then links are
    ''' rebuilt for known services and missing services are inserted. Returns False at the first
    ''' failed query, leaving the tables partly reconciled, and True when every step succeeded.
    ''' </summary>
    Public Shared Function Repair() As Boolean
        ' Maps Code to definition. Entries are removed as they are found in the Service table, so
        ' whatever remains at the end is the set of services to insert.
        Dim allSrvMap As System.Collections.Generic.Dictionary(Of String, GServiceDef) = New System.Collections.Generic.Dictionary(Of String, GServiceDef)
        For Each service As GServiceDef In GetAllServices()
            ' Dictionary.Add throws ArgumentException on a repeated key, so two definitions
            ' sharing a Code would stop Repair here, before any database change.
            Call allSrvMap.Add(service.Code, service)
        Next
        ' All queries go through the same GSA object; inside the With block a leading dot refers
        ' to it.
        With GSafeGSGlobal_definst.GSA
            ' Deleting every CashDeskType link up front lets AddAllCashDeskTypeProfileServices
            ' insert them again later without duplicates. Links under other company codes survive
            ' this step.
            If .ExecuteQuery("DELETE FROM ProfileService WHERE Profile_CompanyCode" & GBString.VBtoSQLEgal("CashDeskType")) = False Then Return False

            Dim request As String
            Dim record As GBasic.GMDBResultSet

            ' Distinct codes across all companies' links. This pass finds links whose service is
            ' no longer in the catalogue.
            request = ("SELECT DISTINCT Service_Code FROM ProfileService")
            record = Nothing
            ' record is reset to Nothing, and the call hands the result set back through it. On
            ' failure the method returns before reading record.
            If GSafeGSGlobal_definst.GSA.ExecuteQueryWithResultNoNbr(request, record) = False Then Return False
            ' The loop stops at EOF, so an empty ProfileService table gives no iterations.
            While record.EOF = False
                Dim SrvCode As String = GBString.ConvertFromSQL(record.rdoColumns("Service_Code").Value)
                ' A code missing from the catalogue loses all its ProfileService rows, for every
                ' company, and then its Service row. Each failing delete closes the open result
                ' set before returning False.
                If allSrvMap.ContainsKey(SrvCode) = False Then
                    If .ExecuteQuery("DELETE FROM ProfileService WHERE Service_Code" & GBString.VBtoSQLEgal(SrvCode)) = False Then record.Close() : Return False
                    ' Deleting the Service row here also keeps this code out of the later scan of
                    ' Service.
                    If .ExecuteQuery("DELETE FROM Service WHERE Code" & GBString.VBtoSQLEgal(SrvCode)) = False Then record.Close() : Return False
                End If
                record.MoveNext()
            End While
            ' The first result set is closed before record is reused for the scan of Service.
            record.Close()
            ' The second pass reads the Service table itself, which also catches services that
            ' never had any links.
            request = ("SELECT Code FROM Service")
            ' Same record variable, now holding Service codes. A failure here returns with no
            ' result set open, because the first one was already closed.
            If GSafeGSGlobal_definst.GSA.ExecuteQueryWithResultNoNbr(request, record) = False Then Return False

            While record.EOF = False
                ' ConvertFromSQL turns the column value into the String compared against the map
                ' keys. The Dictionary uses its default string comparer, which is case-sensitive,
                ' so a code differing only in case counts as unknown.
                Dim SrvCode As String = GBString.ConvertFromSQL(record.rdoColumns("Code").Value)
                Dim curService As GServiceDef = Nothing
                ' TryGetValue both tests membership and fetches the definition whose mask is used
                ' next.
                If allSrvMap.TryGetValue(SrvCode, curService) Then
                    ' Removing the code marks it as already in the database, so the final loop
                    ' does not insert it again.
                    Call allSrvMap.Remove(SrvCode)
                    ' Recreates the CashDeskType links deleted at the start, from the current
                    ' mask. Example: STSendAD has mask 48 and gets 4-CDK and 5-SMC.
                    If curService.AddAllCashDeskTypeProfileServices() = False Then record.Close() : Return False

                Else
                    ' Service rows whose code is not in the catalogue are deleted. Any links such
                    ' a code had were already removed in the first pass.
                    If .ExecuteQuery("DELETE FROM Service WHERE Code" & GBString.VBtoSQLEgal(SrvCode)) = False Then record.Close() : Return False
                End If
                record.MoveNext()
            End While
            ' Closed before the inserts, so no result set stays open while AddService runs.
            record.Close()

            ' Whatever is left in the map was not found in Service. Each one is inserted together
            ' with its label and links.
            For Each missingSrv As GServiceDef In allSrvMap.Values
                ' AddNew mode means insert plus links. A failure here stops the loop, and missing
                ' services handled earlier in the loop stay inserted.
                If missingSrv.AddService(CreateServiceModeEnum.AddNew) = False Then Return False
            Next
        End With
        ' Reached only when every delete, scan and insert succeeded.
        Return True
    End Function

    ''' <summary>
    ''' Builds the whole catalogue fresh on each call, so every caller gets new instances. The
    ''' insertion order here is the order in which AddAllServices and Repair's final inserts run.
    ''' Codes must be unique. Entries that share a label member, such as ESLUpdate, get the same
    ''' label text.
    ''' </summary>
    Public Shared Function GetAllServices() As GServiceDef()
        ' A temporary list; only the array built from it is returned.
        Dim srvCol As System.Collections.Generic.List(Of GServiceDef) = New System.Collections.Generic.List(Of GServiceDef)
        ' Masks in this group: 15 = 1+2+4+8 links a service to 0-CEN, 1-AUX, 2-INT and 3-AIC. Mask
        ' 3 = 1+2, used by the Upd entries below, links only 0-CEN and 1-AUX.
        srvCol.Add(New GServiceDef("SGeneralData", "80000000000000000000000000000000", EServiceLabel.ESLGeneralData, 15))
        srvCol.Add(New GServiceDef("SGDCompany", "80000000000000000000000000000100", EServiceLabel.ESLCompany, 15))
        ' ESLUpdate gives this entry and most of the other Upd entries the same label text; only
        ' the code and flag tell them apart.
        srvCol.Add(New GServiceDef("SGDCompanyUpd", "80000000000000000000000000000101", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDUser", "80000000000000000000000000000200", EServiceLabel.ESLUser, 15))
        srvCol.Add(New GServiceDef("SGDUserUpd", "80000000000000000000000000000201", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDPriceCalendar", "80000000000000000000000000000400", EServiceLabel.ESLPriceCalendar, 15))
        srvCol.Add(New GServiceDef("SGDPriceCalendarUpd", "80000000000000000000000000000401", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDSaleCalendar", "80000000000000000000000000000800", EServiceLabel.ESLSaleCalendar, 15))
        srvCol.Add(New GServiceDef("SGDSaleCalendarUpd", "80000000000000000000000000000801", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDActivityCalendar", "80000000000000000000000000001000", EServiceLabel.ESLActivityCalendar, 15))
        srvCol.Add(New GServiceDef("SGDActivityCalendarUpd", "80000000000000000000000000001001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDDayCodeCalendar", "80000000000000000000000000002000", EServiceLabel.ESLDayCodeCalendar, 15))
        srvCol.Add(New GServiceDef("SGDDayCodeCalendarUpd", "80000000000000000000000000002001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDTax", "80000000000000000000000000008000", EServiceLabel.ESLTax, 15))
        srvCol.Add(New GServiceDef("SGDTaxUpd", "80000000000000000000000000008001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDCurrency", "80000000000000000000000000100000", EServiceLabel.ESLCurrency, 15))
        srvCol.Add(New GServiceDef("SGDCurrencyUpd", "80000000000000000000000000100001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDRate", "80000000000000000000000000200000", EServiceLabel.ESLRate, 15))
        srvCol.Add(New GServiceDef("SGDRateUpd", "80000000000000000000000000200001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDPaymentType", "80000000000000000000000000400000", EServiceLabel.ESLPaymentType, 15))
        srvCol.Add(New GServiceDef("SGDPaymentTypeUpd", "80000000000000000000000000400001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDConfiguration", "80000000000000000000000000800000", EServiceLabel.ESLConfiguration, 15))
        srvCol.Add(New GServiceDef("SGDConfigurationUpd", "80000000000000000000000000800001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDCashDesk", "80000000000000000000000001000000", EServiceLabel.ESLCashDesk, 15))
        srvCol.Add(New GServiceDef("SGDCashDeskUpd", "80000000000000000000000001000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDCashDeskModel", "80000000000000000000000002000000", EServiceLabel.ESLCashDeskModel, 15))
        srvCol.Add(New GServiceDef("SGDCashDeskModelUpd", "80000000000000000000000002000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDProductType", "80000000000000000000000004000000", EServiceLabel.ESLProductType, 15))
        srvCol.Add(New GServiceDef("SGDProductTypeUpd", "80000000000000000000000004000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDCustomerType", "80000000000000000000000008000000", EServiceLabel.ESLCustomerType, 15))
        srvCol.Add(New GServiceDef("SGDCustomerTypeUpd", "80000000000000000000000008000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDUnit", "80000000000000000000000010000000", EServiceLabel.ESLUnit, 15))
        srvCol.Add(New GServiceDef("SGDUnitUpd", "80000000000000000000000010000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDInfoList", "80000000000000000000000020000000", EServiceLabel.ESLInfoList, 15))
        srvCol.Add(New GServiceDef("SGDInfoListUpd", "80000000000000000000000020000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDMoreInfo", "80000000000000000000000040000000", EServiceLabel.ESLMoreInfo, 15))
        srvCol.Add(New GServiceDef("SGDMoreInfoUpd", "80000000000000000000000040000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDTicket", "80000000000000000000000080000000", EServiceLabel.ESLTicket, 15))
        srvCol.Add(New GServiceDef("SGDTicketUpd", "80000000000000000000000080000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDTicketGroup", "80000000000000000000000200000000", EServiceLabel.ESLTicketGroup, 15))
        srvCol.Add(New GServiceDef("SGDTicketGroupUpd", "80000000000000000000000200000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDPriceGroup", "80000000000000000000000400000000", EServiceLabel.ESLPriceGroup, 15))
        srvCol.Add(New GServiceDef("SGDPriceGroupUpd", "80000000000000000000000400000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDParamTicket", "80000000000000000000000800000000", EServiceLabel.ESLParamTicket, 15))
        srvCol.Add(New GServiceDef("SGDParamTicketUpd", "80000000000000000000000800000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDSupport", "80000000000000000000002000000000", EServiceLabel.ESLSupport, 15))
        srvCol.Add(New GServiceDef("SGDSupportUpd", "80000000000000000000002000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDBackground", "80000000000000000000004000000000", EServiceLabel.ESLBackground, 15))
        srvCol.Add(New GServiceDef("SGDBackgroundUpd", "80000000000000000000004000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDPrintingFormat", "80000000000000000000008000000000", EServiceLabel.ESLPrintingFormat, 15))
        srvCol.Add(New GServiceDef("SGDPrintingFormatUpd", "80000000000000000000008000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDReceipt", "80000000000000000000010000000000", EServiceLabel.ESLReceipt, 15))
        srvCol.Add(New GServiceDef("SGDReceiptUpd", "80000000000000000000010000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDDuplicata", "80000000000000000000020000000000", EServiceLabel.ESLDuplicata, 15))
        srvCol.Add(New GServiceDef("SGDDuplicataUpd", "80000000000000000000020000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDContractCustomer", "80000000000000000000040000000000", EServiceLabel.ESLContractCustomer, 15))
        srvCol.Add(New GServiceDef("SGDContractCustomerUpd", "80000000000000000000040000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDStandardContract", "80000000000000000000080000000000", EServiceLabel.ESLStandardContract, 15))
        srvCol.Add(New GServiceDef("SGDStandardContractUpd", "80000000000000000000080000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDBlockContract", "80000000000000000000100000000000", EServiceLabel.ESLBlockContract, 15))
        srvCol.Add(New GServiceDef("SGDBlockContractUpd", "80000000000000000000100000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDAdvert", "80000000000000000000200000000000", EServiceLabel.ESLAdvert, 15))
        srvCol.Add(New GServiceDef("SGDAdvertUpd", "80000000000000000000200000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDPaper", "80000000000000000000400000000000", EServiceLabel.ESLPaper, 15))
        srvCol.Add(New GServiceDef("SGDPaperUpd", "80000000000000000000400000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDPictureLoaded", "80000000000000000002000000000000", EServiceLabel.ESLPictureLoaded, 15))
        srvCol.Add(New GServiceDef("SGDPictureLoadedUpd", "80000000000000000002000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDBedDayContract", "80000000000000000004000000000000", EServiceLabel.ESLBedDayContract, 15))
        srvCol.Add(New GServiceDef("SGDBedDayContractUpd", "80000000000000000004000000000001", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SGDCommContract", "80000000000000000010000000000000", EServiceLabel.ESLCommContract, 15))
        srvCol.Add(New GServiceDef("SGDCommContractUpd", "80000000000000000010000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDShowCalendar", "80000000000000000020000000000000", EServiceLabel.ESLShowCalendar, 15))
        srvCol.Add(New GServiceDef("SGDShowCalendarUpd", "80000000000000000020000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDIban", "80000000000000000040000000000000", EServiceLabel.ESLIban, 15))
        srvCol.Add(New GServiceDef("SGDIbanUpd", "80000000000000000040000000000001", EServiceLabel.ESLUpdate, 3))

        ' This pair takes its labels from ESASRide and ESASRideUpd rather than from an ESL member,
        ' and keeps the 15/3 mask split.
        srvCol.Add(New GServiceDef("SGDRideContract", "80000000000000000080000000000000", EServiceLabel.ESASRide, 15))
        srvCol.Add(New GServiceDef("SGDRideContractUpd", "80000000000000000080000000000001", EServiceLabel.ESASRideUpd, 3))

        srvCol.Add(New GServiceDef("SGDSupportType", "80000000000000000200000000000000", EServiceLabel.ESGDSupportType, 15))
        srvCol.Add(New GServiceDef("SGDSupportTypeUpd", "80000000000000000200000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDPaylaterLinear", "80000000000000000400000000000000", EServiceLabel.ESLPaylaterLinear, 15))
        srvCol.Add(New GServiceDef("SGDPaylaterLinearUpd", "80000000000000000400000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDPaylaterNoLinear", "80000000000000000800000000000000", EServiceLabel.ESLPaylaterNoLinear, 15))
        srvCol.Add(New GServiceDef("SGDPaylaterNoLinearUpd", "80000000000000000800000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDProfile", "80000000000000001000000000000000", EServiceLabel.ESLProfile, 15))
        srvCol.Add(New GServiceDef("SGDProfileUpd", "80000000000000001000000000000001", EServiceLabel.ESLUpdate, 3))

        srvCol.Add(New GServiceDef("SGDSiteProfile", "80000000000000002000000000000000", EServiceLabel.ESLSiteProfile, 15))
        srvCol.Add(New GServiceDef("SGDSiteProfileUpd", "80000000000000002000000000000001", EServiceLabel.ESLUpdate, 3))

        ' Mask 31 = 1+2+4+8+16 adds 4-CDK to the four profiles of mask 15.
        srvCol.Add(New GServiceDef("SGDStock", "88000000000000000000000000000000", EServiceLabel.ESLStock, 31))


        'Services de VENTE
        srvCol.Add(New GServiceDef("SSale", "40000000000000000000000000000000", EServiceLabel.ESLSale, 31))
        ' Every entry in this group uses 31 except SSMoneticCard, which uses 63 and is therefore
        ' also linked to 5-SMC.
        srvCol.Add(New GServiceDef("SSSaleConfiguration", "40000000000000000000000000000200", EServiceLabel.ESLSaleConfiguration, 31))
        srvCol.Add(New GServiceDef("SSCashDeskModelConfigurationUpd", "40000000000000000000000000000201", EServiceLabel.ESLCashDeskModelConfigurationUpd, 31))
        srvCol.Add(New GServiceDef("SSUserConfigurationUpd", "40000000000000000000000000000202", EServiceLabel.ESLUserConfigurationUpd, 31))
        srvCol.Add(New GServiceDef("SSCashDeskConfigurationUpd", "40000000000000000000000000000204", EServiceLabel.ESLCashDeskConfigurationUpd, 31))
        srvCol.Add(New GServiceDef("SSCancel", "40000000000000000000000000001000", EServiceLabel.ESLCancel, 31))
        srvCol.Add(New GServiceDef("SSValidityDate", "40000000000000000000000000002000", EServiceLabel.ESLValidityDate, 31))
        srvCol.Add(New GServiceDef("SSPriceGroup", "40000000000000000000000000004000", EServiceLabel.ESLSalePriceGroup, 31))
        srvCol.Add(New GServiceDef("SSSaleToContractCustomer", "40000000000000000000000000010000", EServiceLabel.ESLSaleToContractCustomer, 31))
        srvCol.Add(New GServiceDef("SSAdjustPayment", "40000000000000000000000000040000", EServiceLabel.ESLAdjustPayment, 31))
        srvCol.Add(New GServiceDef("SSAdjustContractCustomer", "40000000000000000000000000080000", EServiceLabel.ESLAdjustContractCustomer, 31))
        srvCol.Add(New GServiceDef("SSNegativeTariff", "40000000000000000000000000400000", EServiceLabel.ESSNegativeTariff, 31))
        srvCol.Add(New GServiceDef("SSLinkTicketQuantity", "40000000000000000000000000800000", EServiceLabel.ESLLinkTicketQuantity, 31))
        srvCol.Add(New GServiceDef("SSLinkTicketManualPrice", "40000000000000000000000001000000", EServiceLabel.ESLLinkTicketManualPrice, 31))
        srvCol.Add(New GServiceDef("SSEraseRecycle", "40000000000000000000000001100000", EServiceLabel.ESSEraseRecycle, 31))
        srvCol.Add(New GServiceDef("SSDeposit", "40000000000000000000000001200000", EServiceLabel.ESSDeposit, 31))
        srvCol.Add(New GServiceDef("SSAutoPrint", "40000000000000000000000002000000", EServiceLabel.ESSAutoPrint, 31))
        srvCol.Add(New GServiceDef("SSValidityDateOutOfSeason", "40000000000000000000000004000000", EServiceLabel.ESLValidityDateOutOfSeason, 31))

        srvCol.Add(New GServiceDef("SSReport", "40000000000000000000000000200000", EServiceLabel.ESSReport, 31))
        srvCol.Add(New GServiceDef("SSRCashState", "40000000000000000000000000200001", EServiceLabel.ESSRCashState, 31))
        srvCol.Add(New GServiceDef("SSRSaleBook", "40000000000000000000000000200002", EServiceLabel.ESSRSaleBook, 31))
        srvCol.Add(New GServiceDef("SSRTermBook", "40000000000000000000000000200004", EServiceLabel.ESSRTermBook, 31))
        srvCol.Add(New GServiceDef("SSRCancelBook", "40000000000000000000000000200008", EServiceLabel.ESSRCancelBook, 31))
        srvCol.Add(New GServiceDef("SSRFreeBook", "40000000000000000000000000200010", EServiceLabel.ESSRFreeBook, 31))
        srvCol.Add(New GServiceDef("SSRPaymentList", "40000000000000000000000000200020", EServiceLabel.ESSRPaymentList, 31))
        srvCol.Add(New GServiceDef("SSRTermList", "40000000000000000000000000200040", EServiceLabel.ESSRTermList, 31))
        srvCol.Add(New GServiceDef("SSRBalance", "40000000000000000000000000200080", EServiceLabel.ESSRBalance, 31))
        srvCol.Add(New GServiceDef("SSRHistoryBook", "40000000000000000000000000200011", EServiceLabel.ESSRHistoryBook, 31))
        srvCol.Add(New GServiceDef("SSRRecycledDataCarriers", "40000000000000000000000000200021", EServiceLabel.ESSRRecycledDataCarriers, 31))
        srvCol.Add(New GServiceDef("SSRDefects", "40000000000000000000000000200041", EServiceLabel.ESSRDefects, 31))
        srvCol.Add(New GServiceDef("SSRAttribute", "40000000000000000000000000200042", EServiceLabel.ESSRAttribute, 31))
        srvCol.Add(New GServiceDef("SSFreeTimeSpecialOp", "40000000000000000000000008000000", EServiceLabel.ESSFreeTimeSpecialOp, 31))
        srvCol.Add(New GServiceDef("SSFreeTimeAddOn", "40000000000000000000000008000001", EServiceLabel.ESSFreeTimeAddOn, 31))
        srvCol.Add(New GServiceDef("SSFreeTimeRepayment", "40000000000000000000000008000002", EServiceLabel.ESSFreeTimeRepayment, 31))
        ' Mask 63 sets all six checked bits, linking 0-CEN through 5-SMC.
        srvCol.Add(New GServiceDef("SSMoneticCard", "40000000000000000000000010000000", EServiceLabel.ESSMoneticCard, 63))
        srvCol.Add(New GServiceDef("SSChangeAccountDate", "40000000000000000000000020000000", EServiceLabel.ESSChangeAccountDate, 31))

        srvCol.Add(New GServiceDef("SSRefund", "40000000000000000000000040000000", EServiceLabel.ESSRefund, 31))
        srvCol.Add(New GServiceDef("SSRefundPartial", "40000000000000000000000040000001", EServiceLabel.ESSRefundPartial, 31))
        srvCol.Add(New GServiceDef("SSCancelByCard", "40000000000000000000000080000000", EServiceLabel.ESSCancelByCard, 31))
        srvCol.Add(New GServiceDef("SSDuplicateOnDemand", "40000000000000000000000100000000", EServiceLabel.ESSDuplicateOnDemand, 31))
        srvCol.Add(New GServiceDef("SSPaylater", "40000000000000000000000200000000", EServiceLabel.ESSPaylater, 31))
        srvCol.Add(New GServiceDef("SNewCashDesk", "40000000000000000000008000000000", EServiceLabel.ESLNewCashDesk, 31))

        srvCol.Add(New GServiceDef("SSRecyclePermission", "40000000000000000000010000000000", EServiceLabel.ESSRecyclePermission, 31))

        srvCol.Add(New GServiceDef("SSManualCashDrawer", "40000000000000000000020000000000", EServiceLabel.ESSManualCashDrawer, 31))
        srvCol.Add(New GServiceDef("SSBlockUnblock", "40000000000000000000040000000000", EServiceLabel.ESSBlockUnblock, 31))
        srvCol.Add(New GServiceDef("SSUnblock", "40000000000000000000040000000001", EServiceLabel.ESSUnblock, 31))


        'Services de PERIPHERIQUES
        srvCol.Add(New GServiceDef("SDeviceConfiguration", "20000000000000000000000000000000", EServiceLabel.ESLDeviceConfiguration, 63))
        srvCol.Add(New GServiceDef("SDCDistantPrinter", "20000000000000000000000000000100", EServiceLabel.ESLDistantPrinter, 63))
        srvCol.Add(New GServiceDef("SDCVirtualDTAPrinter", "20000000000000000000000000000200", EServiceLabel.ESLVirtualDTAPrinter, 63))
        srvCol.Add(New GServiceDef("SDeviceConfigurationUpd", "20000000000000000000000000000300", EServiceLabel.ESLDeviceConfigurationUpd, 63))

        'Services de CAISSE
        srvCol.Add(New GServiceDef("SAccount", "10000000000000000000000000000000", EServiceLabel.ESLAccount, 15))
        srvCol.Add(New GServiceDef("SALoadUnLoad", "10000000000000000000000000000100", EServiceLabel.ESLLoadUnLoad, 15))
        srvCol.Add(New GServiceDef("SAReportAcc", "10000000000000000000000000000200", EServiceLabel.ESLReportAcc, 15))
        srvCol.Add(New GServiceDef("SAReportStat", "10000000000000000000000000000400", EServiceLabel.ESLReportStat, 15))
        srvCol.Add(New GServiceDef("SAUpdateMoreInfo", "10000000000000000000000000000401", EServiceLabel.ESLUpdateMoreInfo, 15))
        srvCol.Add(New GServiceDef("SAReportMon", "10000000000000000000000000000800", EServiceLabel.ESLReportMon, 15))
        srvCol.Add(New GServiceDef("SAValidateDay", "10000000000000000000000000001000", EServiceLabel.ESAValidateDay, 15))

        'Services de TRANSMISSION
        srvCol.Add(New GServiceDef("STransmission", "08000000000000000000000000000000", EServiceLabel.ESLTransmission, 53))
        srvCol.Add(New GServiceDef("STConfiguration", "08000000000000000000000000000100", EServiceLabel.ESLTransConfiguration, 53))
        ' This update entry uses mask 53 like its parent, not the 3 used by the Upd entries of the
        ' first group.
        srvCol.Add(New GServiceDef("STConfigurationUpd", "08000000000000000000000000000101", EServiceLabel.ESLUpdate, 53))
        srvCol.Add(New GServiceDef("STSendGD", "08000000000000000000000000000200", EServiceLabel.ESLSendGD, 53))
        ' Mask 48 = 32+16: linked only to 4-CDK and 5-SMC.
        srvCol.Add(New GServiceDef("STSendAD", "08000000000000000000000000000400", EServiceLabel.ESLSendAD, 48))
        srvCol.Add(New GServiceDef("STSendSale", "08000000000000000000000000000800", EServiceLabel.ESLSendSale, 53))
        srvCol.Add(New GServiceDef("STSendDevice", "08000000000000000000000000001000", EServiceLabel.ESLSendDevice, 53))
        ' Mask 52 = 32+16+4: linked to 2-INT, 4-CDK and 5-SMC.
        srvCol.Add(New GServiceDef("STReceptGD", "08000000000000000000000000002000", EServiceLabel.ESLReceptGD, 52))
        srvCol.Add(New GServiceDef("STReceptAD", "08000000000000000000000000004000", EServiceLabel.ESLReceptAD, 53))
        srvCol.Add(New GServiceDef("STReceptSale", "08000000000000000000000000008000", EServiceLabel.ESLReceptSale, 53))
        srvCol.Add(New GServiceDef("STReceptDevice", "08000000000000000000000000010000", EServiceLabel.ESLReceptDevice, 53))
        srvCol.Add(New GServiceDef("STScrub", "08000000000000000000000000020000", EServiceLabel.ESLScrubCashDesk, 53))
        srvCol.Add(New GServiceDef("STSendArticle", "08000000000000000000000000040000", EServiceLabel.ESLSendArticle, 53))
        srvCol.Add(New GServiceDef("STReceptArticle", "08000000000000000000000000080000", EServiceLabel.ESLReceptArticle, 52))

        srvCol.Add(New GServiceDef("STPlanning", "08000000000000000000000000400000", EServiceLabel.ESLTransmissionPlanning, 53))
        srvCol.Add(New GServiceDef("STUseUserModels", "08000000000000000000000000800000", EServiceLabel.ESLTransmissionUseUserModels, 53))
        srvCol.Add(New GServiceDef("STSendPhoto", "08000000000000000000000001000000", EServiceLabel.ESLSendPhoto, 52))
        srvCol.Add(New GServiceDef("STRecvPhoto", "08000000000000000000000002000000", EServiceLabel.ESLRecvPhoto, 53))
        srvCol.Add(New GServiceDef("STSendClient", "08000000000000000000000004000000", EServiceLabel.ESLSendClient, 53))
        srvCol.Add(New GServiceDef("STRecvClient", "08000000000000000000000008000000", EServiceLabel.ESLRecvClient, 52))
        srvCol.Add(New GServiceDef("STSendClientAndPhoto", "08000000000000000000000010000000", EServiceLabel.ESLSendClientAndPhoto, 53))
        srvCol.Add(New GServiceDef("STRecvClientAndPhoto", "08000000000000000000000020000000", EServiceLabel.ESLRecvClientAndPhoto, 52))
        srvCol.Add(New GServiceDef("STSendSupervFiles", "08000000000000000000000040000000", EServiceLabel.ESLSendSupervFiles, 52))

        ' Mask 4 links the two export entries to 2-INT alone. Mask 5 = 4+1, on the two import
        ' entries, adds 0-CEN.
        srvCol.Add(New GServiceDef("STAccountingPartExport", "08000000000000000000000080000000", EServiceLabel.ESLAccountingPartExport, 4))
        srvCol.Add(New GServiceDef("STAccountingPartImport", "08000000000000000000000100000000", EServiceLabel.ESLAccountingPartImport, 5))
        srvCol.Add(New GServiceDef("STInvoicingPartExport", "08000000000000000000000200000000", EServiceLabel.ESLInvoicingPartExport, 4))
        srvCol.Add(New GServiceDef("STInvoicingPartImport", "08000000000000000000000400000000", EServiceLabel.ESLInvoicingPartImport, 5))

        'Services FACTURATION
        srvCol.Add(New GServiceDef("SFacturation", "04000000000000000000000000000000", EServiceLabel.ESLFacturation, 15))
        srvCol.Add(New GServiceDef("SFStandardContract", "04000000000000000000000000000100", EServiceLabel.ESFStandartContract, 15))
        srvCol.Add(New GServiceDef("SFBlockContract", "04000000000000000000000000000200", EServiceLabel.ESFBlockContract, 15))
        srvCol.Add(New GServiceDef("SFSectorContract", "04000000000000000000000000000400", EServiceLabel.ESFSectorContract, 15))
        srvCol.Add(New GServiceDef("SFSectorContractAjust", "04000000000000000000000000000401", EServiceLabel.ESFSectorContractAdjust, 15))
        srvCol.Add(New GServiceDef("SFBedDayContract", "04000000000000000000000000000800", EServiceLabel.ESFBedDayContract, 15))

        srvCol.Add(New GServiceDef("SFInvoice", "04000000000000000000000000001000", EServiceLabel.ESFInvoice, 15))
        srvCol.Add(New GServiceDef("SFInvoiceUpd", "04000000000000000000000000001001", EServiceLabel.ESFInvoiceUpd, 15))

        srvCol.Add(New GServiceDef("SFPayment", "04000000000000000000000000002000", EServiceLabel.ESFPayment, 15))
        srvCol.Add(New GServiceDef("SFPaymentUpd", "04000000000000000000000000002001", EServiceLabel.ESFPaymentUpd, 15))

        srvCol.Add(New GServiceDef("SFCredit", "04000000000000000000000000004000", EServiceLabel.ESFCredit, 15))
        srvCol.Add(New GServiceDef("SFCreditUpd", "04000000000000000000000000004001", EServiceLabel.ESFCreditUpd, 15))

        srvCol.Add(New GServiceDef("SFFollowup", "04000000000000000000000000008000", EServiceLabel.ESFFollowup, 15))
        srvCol.Add(New GServiceDef("SFConfig", "04000000000000000000000000010000", EServiceLabel.ESFConfig, 15))
        srvCol.Add(New GServiceDef("SFConfigUpd", "04000000000000000000000000010001", EServiceLabel.ESFConfigUpd, 15))

        srvCol.Add(New GServiceDef("SFAdjustment", "04000000000000000000000000020000", EServiceLabel.ESFAdjustment, 15))
        srvCol.Add(New GServiceDef("SFAdjustmentUpd", "04000000000000000000000000020001", EServiceLabel.ESFAdjustmentUpd, 15))
        ' SFCommContract takes its label from ESFPeriod.
        srvCol.Add(New GServiceDef("SFCommContract", "04000000000000000000000000080000", EServiceLabel.ESFPeriod, 15))

        srvCol.Add(New GServiceDef("SFAdjAccount", "04000000000000000000000000100000", EServiceLabel.ESFAdjAccount, 15))
        srvCol.Add(New GServiceDef("SFRideContract", "04000000000000000000000000200000", EServiceLabel.ESFRideContract, 15))
        srvCol.Add(New GServiceDef("SFDunningLetter", "04000000000000000000000000400000", EServiceLabel.ESFDunningLetter, 15))

        'Services d'AJUSTEMENT
        srvCol.Add(New GServiceDef("SAdjustment", "02000000000000000000000000000000", EServiceLabel.ESLAdjustment, 31))
        srvCol.Add(New GServiceDef("SAdjSubstractSale", "02000000000000000000000000000100", EServiceLabel.ESLAdjSubstractSale, 31))
        srvCol.Add(New GServiceDef("SAdjSubstractCancel", "02000000000000000000000000000200", EServiceLabel.ESLAdjSubstractCancel, 31))
        srvCol.Add(New GServiceDef("SAdjUpdateDate", "02000000000000000000000000000400", EServiceLabel.ESAdjUpdateDate, 31))

        ' Cartes de Paiement Electronique
        srvCol.Add(New GServiceDef("SElectronicPay", "01000000000000000000000000000000", EServiceLabel.ESLCardsManagement, 63))
        srvCol.Add(New GServiceDef("SEPCardSystem", "01000000000000000000000000000100", EServiceLabel.ESLCardSystem, 63))
        srvCol.Add(New GServiceDef("SEPPrivateCardG7Magcard", "01000000000000000000000000000101", EServiceLabel.ESLPrivateCardG7Magcard, 63))
        srvCol.Add(New GServiceDef("SEPPrivateCardG7Keycard", "01000000000000000000000000000102", EServiceLabel.ESLPrivateCardG7Keycard, 63))
        srvCol.Add(New GServiceDef("SEPLoyaltyCardG7Barcode", "01000000000000000000000000000104", EServiceLabel.ESLLoyaltyCardG7Barcode, 63))
        srvCol.Add(New GServiceDef("SEPLoyaltyCardG7Keycard", "01000000000000000000000000000108", EServiceLabel.ESLLoyaltyCardG7Keycard, 63))
        srvCol.Add(New GServiceDef("SEPPrivateCardG7Barcode", "01000000000000000000000000000116", EServiceLabel.ESLPrivateCardG7Barcode, 63))

        srvCol.Add(New GServiceDef("SEPContractType", "01000000000000000000000000000200", EServiceLabel.ESLContractType, 63))
        srvCol.Add(New GServiceDef("SEPContreMarque", "01000000000000000000000000000201", EServiceLabel.ESLContreMarque, 63))
        srvCol.Add(New GServiceDef("SEPActionCard", "01000000000000000000000000000202", EServiceLabel.ESLActionCard, 63))
        srvCol.Add(New GServiceDef("SEPClubCard", "01000000000000000000000000000204", EServiceLabel.ESLClubCard, 63))
        srvCol.Add(New GServiceDef("SEPHobbiesCard", "01000000000000000000000000000208", EServiceLabel.ESLHobbiesCard, 63))
        srvCol.Add(New GServiceDef("SEPSTGMLoyaltyCard", "01000000000000000000000000000216", EServiceLabel.ESLSTGMLoyaltyCard, 63))
        srvCol.Add(New GServiceDef("SEPFreeTimeCard", "01000000000000000000000000000232", EServiceLabel.ESLFreeTimeCard, 63))
        srvCol.Add(New GServiceDef("SEPLoyaltyMilesCard", "01000000000000000000000000000264", EServiceLabel.ESLMilesCard, 63))

        ' 31 here, unlike the 63 of the entries above.
        srvCol.Add(New GServiceDef("SEPCreateCard", "01000000000000000000000000000400", EServiceLabel.ESLSEPCreateCard, 31))
        srvCol.Add(New GServiceDef("SEPReloadCard", "01000000000000000000000000000800", EServiceLabel.ESLSEPReloadCard, 31))

        'Temps des pistes
        srvCol.Add(New GServiceDef("SSkiTime", "00800000000000000000000000000000", EServiceLabel.ESLSkiTime, 31))
        srvCol.Add(New GServiceDef("SSTWaitTime", "00800000000000000000000000000100", EServiceLabel.ESLWaitTime, 31))

        '-----------------------------------------------------------------------
        srvCol.Add(New GServiceDef("SControlData", "00200000000000000000000000000000", EServiceLabel.ESControlData, 15))
        srvCol.Add(New GServiceDef("SCDCompany", "00200000000000000000000000000100", EServiceLabel.ESCDCompany, 15))
        srvCol.Add(New GServiceDef("SCDCompanyUpd", "00200000000000000000000000000101", EServiceLabel.ESCDCompanyUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiCustomerType", "00200000000000000000000000000200", EServiceLabel.ESCDACSkiCustomerType, 15))
        srvCol.Add(New GServiceDef("SCDACSkiCustomerTypeUpd", "00200000000000000000000000000201", EServiceLabel.ESCDACSkiCustomerTypeUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiValidity", "00200000000000000000000000000400", EServiceLabel.ESCDACSkiValidity, 15))
        srvCol.Add(New GServiceDef("SCDACSkiValidityUpd", "00200000000000000000000000000401", EServiceLabel.ESCDACSkivalidityUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiCustomerTypeLink", "00200000000000000000000000000800", EServiceLabel.ESCDACSkiCustomerTypeLink, 15))
        srvCol.Add(New GServiceDef("SCDACSkiCustomerTypeLinkUpd", "00200000000000000000000000000801", EServiceLabel.ESCDACSkiCustomerTypeLinkUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiValidityLink", "00200000000000000000000000001000", EServiceLabel.ESCDACSkiValidityLink, 15))
        srvCol.Add(New GServiceDef("SCDACSkiValidityLinkUpd", "00200000000000000000000000001001", EServiceLabel.ESCDACSkiValidityLinkUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiTicket", "00200000000000000000000000002000", EServiceLabel.ESCDACSkiTicket, 15))
        srvCol.Add(New GServiceDef("SCDACSkiTicketUpd", "00200000000000000000000000002001", EServiceLabel.ESCDACSkiTicketUpd, 3))
        srvCol.Add(New GServiceDef("SCDACSkiActualization", "00200000000000000000000000004000", EServiceLabel.ESCDACSkiActualization, 15))
        srvCol.Add(New GServiceDef("SCDOcc", "00200000000000000000000000008000", EServiceLabel.ESCDOcc, 15))


        ' Every entry in this group uses 31, including SCRMFMUpdate, which also reuses ESLUpdate
        ' for its label.
        srvCol.Add(New GServiceDef("SCustomerRelationshipManagement", "00100000000000000000000000000000", EServiceLabel.ESCustomerRelationshipManagement, 31))
        srvCol.Add(New GServiceDef("SCRMClientManagement", "00100000000000000000000000000100", EServiceLabel.ESCLientManagement, 31))
        srvCol.Add(New GServiceDef("SCRMCMUpdate", "00100000000000000000000000000101", EServiceLabel.ESCMUpdate, 31))
        srvCol.Add(New GServiceDef("SCRMCMUpdateCode", "00100000000000000000000000000102", EServiceLabel.ESCMUpdateCode, 31))
        srvCol.Add(New GServiceDef("SCRMCMUpdateLoyalty", "00100000000000000000000000000104", EServiceLabel.ESCMUpdateLoyalty, 31))
        srvCol.Add(New GServiceDef("SCRMCMBlockCard", "00100000000000000000000000000108", EServiceLabel.ESCMBlockCard, 31))
        srvCol.Add(New GServiceDef("SCRMCMCloneCard", "00100000000000000000000000000110", EServiceLabel.ESCMCloneCard, 31))
        srvCol.Add(New GServiceDef("SCRMCMDeleteCard", "00100000000000000000000000000112", EServiceLabel.ESCMDeleteCard, 31))

        srvCol.Add(New GServiceDef("SCRMOrderManagement", "00100000000000000000000000000200", EServiceLabel.ESOrder, 31))
        srvCol.Add(New GServiceDef("SCRMOMCreateUpdateTicket", "00100000000000000000000000000201", EServiceLabel.ESOCreateUpdateTicket, 31))
        srvCol.Add(New GServiceDef("SCRMOMEditTicket", "00100000000000000000000000000202", EServiceLabel.ESOEditTicket, 31))
        srvCol.Add(New GServiceDef("SCRMOMCreateUpdatePayment", "00100000000000000000000000000204", EServiceLabel.ESOCreateUpdatePayment, 31))
        srvCol.Add(New GServiceDef("SCRMOMEncashPayment", "00100000000000000000000000000208", EServiceLabel.ESOEncashPayment, 31))
        srvCol.Add(New GServiceDef("SCRMOMArchive", "00100000000000000000000000000210", EServiceLabel.ESOArchive, 31))
        srvCol.Add(New GServiceDef("SCRMOMDeleteOrder", "00100000000000000000000000000212", EServiceLabel.ESODeleteOrder, 31))
        srvCol.Add(New GServiceDef("SCRMOMDeletePayment", "00100000000000000000000000000214", EServiceLabel.ESODeletePayment, 31))
        srvCol.Add(New GServiceDef("SCRMOMMassOrder", "00100000000000000000000000000218", EServiceLabel.ESOMassOrders, 31))

        srvCol.Add(New GServiceDef("SCRMFamilyManagement", "00100000000000000000000000000400", EServiceLabel.ESFamily, 31))
        srvCol.Add(New GServiceDef("SCRMFMUpdate", "00100000000000000000000000000401", EServiceLabel.ESLUpdate, 31))
        srvCol.Add(New GServiceDef("SCRMConfig", "00100000000000000000000000000800", EServiceLabel.ESCRMConfig, 31))

        srvCol.Add(New GServiceDef("SCRMManualMilesManagement", "00100000000000000000000000001000", EServiceLabel.ESCMManualMilesManagement, 31))
        ' SCRMMMUpdate takes its label from ESCMMMCreditDebit.
        srvCol.Add(New GServiceDef("SCRMMMUpdate", "00100000000000000000000000001001", EServiceLabel.ESCMMMCreditDebit, 31))
        srvCol.Add(New GServiceDef("SCRMMMReset", "00100000000000000000000000001002", EServiceLabel.ESCMMMReset, 31))
        srvCol.Add(New GServiceDef("SCRMChangeMilesContract", "00100000000000000000000000001003", EServiceLabel.ESLSEPChangeMilesContract, 31))


        ' Gestion des articles
        srvCol.Add(New GServiceDef("SArticle", "00080000000000000000000000000000", EServiceLabel.ESLArticle, 31))
        ' Mask 3 links this update only to 0-CEN and 1-AUX, while SArticle above has 31.
        srvCol.Add(New GServiceDef("SArticleUpdate", "00080000000000000000000000000100", EServiceLabel.ESLArticleUpdate, 3))

        ' Location
        srvCol.Add(New GServiceDef("SRental", "00040000000000000000000000000000", EServiceLabel.ESRental, 31))
        srvCol.Add(New GServiceDef("SRUpdateConfig", "00040000000000000000000000000100", EServiceLabel.ESRUpdateConfig, 31))
        srvCol.Add(New GServiceDef("SRChangePrice", "00040000000000000000000000000200", EServiceLabel.ESRUpdatePrice, 31))
        srvCol.Add(New GServiceDef("SRFollow", "00040000000000000000000000000400", EServiceLabel.ESRFollow, 31))
        srvCol.Add(New GServiceDef("SRRental", "00040000000000000000000000000800", EServiceLabel.ESRRental, 31))
        srvCol.Add(New GServiceDef("SRRentalUpdate", "00040000000000000000000000000801", EServiceLabel.ESRRentalUpdate, 31))
        srvCol.Add(New GServiceDef("SRRentalDelete", "00040000000000000000000000000802", EServiceLabel.ESRRentalDelete, 31))

        ' The export and import entries all use 15, including their update entries.
        srvCol.Add(New GServiceDef("SExport", "00010000000000000000000000000000", EServiceLabel.ESExport, 15))
        srvCol.Add(New GServiceDef("SEUpdate", "00010000000000000000000000000100", EServiceLabel.ESEUpdate, 15))

        srvCol.Add(New GServiceDef("SImport", "00008000000000000000000000000000", EServiceLabel.ESImport, 15))
        srvCol.Add(New GServiceDef("SIUpdate", "00008000000000000000000000000100", EServiceLabel.ESIUpdate, 15))

        srvCol.Add(New GServiceDef("SHS2Control", "00004000000000000000000000000000", EServiceLabel.ESHS2Control, 15))
        srvCol.Add(New GServiceDef("SHS2Config", "00004000000000000000000000000100", EServiceLabel.ESHS2Config, 15))
        ' The two HS2 update entries use 3; the other three HS2 entries use 15.
        srvCol.Add(New GServiceDef("SHS2ConfigUpdate", "00004000000000000000000000000101", EServiceLabel.ESHS2ConfigUpdate, 3))
        srvCol.Add(New GServiceDef("SHS2Data", "00004000000000000000000000000200", EServiceLabel.ESHS2Data, 15))
        srvCol.Add(New GServiceDef("SHS2DataRefresh", "00004000000000000000000000000201", EServiceLabel.ESHS2DataRefresh, 3))

        ' Services including other institutionnal services
        srvCol.Add(New GServiceDef("SIEI", "00002000000000000000000000000000", EServiceLabel.ESLIEI, 7))
        srvCol.Add(New GServiceDef("SIEIUpdate", "00002000000000000000000000000100", EServiceLabel.ESLIEIUpdate, 7))
        srvCol.Add(New GServiceDef("SIEIPublishing", "00002000000000000000000000000200", EServiceLabel.ESLIEIPublishing, 7))
        srvCol.Add(New GServiceDef("SIEISaleGeneration", "00002000000000000000000000000400", EServiceLabel.ESLIEISaleGeneration, 7))

        ' Stocks consumables
        '-----------------------------------------------------------------------
        srvCol.Add(New GServiceDef("SSTK", "00001000000000000000000000000000", EServiceLabel.ESLSTK, 19))
        srvCol.Add(New GServiceDef("SSTKUpdate", "00001000000000000000000000000100", EServiceLabel.ESLSTKUpdate, 19))
        srvCol.Add(New GServiceDef("SSTKAdjust", "00001000000000000000000000000200", EServiceLabel.ESLSTKAdjust, 3))
        srvCol.Add(New GServiceDef("SSTKConsolid", "00001000000000000000000000000400", EServiceLabel.ESLSTKConsolid, 3))

        srvCol.Add(New GServiceDef("SSTKQuota", "00001000000000000000000000000800", EServiceLabel.ESSTQuota, 19))
        srvCol.Add(New GServiceDef("SSTKQuotaUpdate", "00001000000000000000000000000810", EServiceLabel.ESSTQuotaUpdate, 3))

        ' Mask 31 covers the first five profiles.
        srvCol.Add(New GServiceDef("SDTAControl", "00000800000000000000000000000000", EServiceLabel.ESDTAControl, 31))

        ' Every entry in this group uses 3 except SCDICashDeskCustomize, which has 31.
        srvCol.Add(New GServiceDef("SCashDeskInventory", "00000400000000000000000000000000", EServiceLabel.ESCashDeskInventory, 3))
        srvCol.Add(New GServiceDef("SCDIDataPresentation", "00000400000000000000000000000100", EServiceLabel.ESCDIDataPresentation, 3))
        srvCol.Add(New GServiceDef("SCDIDataPresentationUpdate", "00000400000000000000000000000101", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SCDIActionPad", "00000400000000000000000000000200", EServiceLabel.ESCDIActionPad, 3))
        srvCol.Add(New GServiceDef("SCDIActionPadUpdate", "00000400000000000000000000000201", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SCDIPreference", "00000400000000000000000000000400", EServiceLabel.ESCDIPreference, 3))
        srvCol.Add(New GServiceDef("SCDIPreferenceUpdate", "00000400000000000000000000000401", EServiceLabel.ESLUpdate, 3))
        srvCol.Add(New GServiceDef("SCDICashDeskCustomize", "00000400000000000000000000000800", EServiceLabel.ESCDICashDeskCustomize, 31))

        ' VB array bounds are upper indices, so Count - 1 gives exactly Count slots. An empty list
        ' would give New GServiceDef(-1) {}, an empty array.
        GetAllServices = New GServiceDef(srvCol.Count - 1) {}
        ' Copies the references into the returned array, so clearing the list afterwards does not
        ' change the array's contents.
        srvCol.CopyTo(GetAllServices, 0)
        Call srvCol.Clear()
    End Function

End Class
