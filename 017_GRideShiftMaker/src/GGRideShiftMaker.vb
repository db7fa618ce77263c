' Turns rides of business (B2B) contract customers that are not yet invoiced into cash-desk sale
' operations and invoice-ride records, then closes the shift and loads it into accounting. Callers
' run Init, then CheckIfAllIsOK, then MakeShifts, and may then call InitMailParam to mail the
' run's log file. MakeShifts opens one shift and handles each customer in its own combined
' GSale/GInvoicing transaction: it reads the follow-up date, finds rides through GetRides, writes
' them with AddSales and AddRides, and saves the next start date. State shared across these calls
' lives in fields: Company and GICRide are set by CheckIfAllIsOK, CashDesk by OpenShift, EndDate
' by Init, and the invoiced-ride cache is filled on first need. A failing customer ends the run at
' once, but customers already committed stay committed.
Imports GBasic
Imports GData
Imports GSale
Imports GICRide
Imports GInvoicing
Imports GSafe
Imports GSDControl
Imports GDCRide
Imports GUI

Public Class GGRideShiftMaker

    ''' <summary>
    ''' Message codes passed to GetMessage; numbering starts at EStart = 1 and runs on by one (EEnd
    ''' = 2, ERRCompany = 3, …), so inserting or reordering members changes which text is read from
    ''' the message database.
    ''' </summary>
    Public Enum ELabel
        EStart = 1
        EEnd
        ERRCompany
        ErrCurrentSeason
        ErrPPUDatabase
        ErrPPUNotAllowed
        EB2B
        ERideFrom
        ERideTo
        EInvoicingAtFirstRide
        EInvoicingPerUsedDay
        ErrNoValorizationPG
        EInsertedAmount
        ETotalAmount
        ErrShiftFollowUp
        ERRInvoiceRideFK
        ERRInvoiceRideInsert
        ERRGSaleET
        ERRGInvoicingET
        ERRGSaleBT
        ERRGInvoicingBT
        ERRNoB2B
        ERRContract
        ESalesForB2B
        ENotInvoicedSales
        ENotInvoicedRides
        ERRUserAndPOSNotSet
        EShift
        EAccountingDate
        EShiftAlreadyExists
        ERRShiftClosing
        ERRAccountingInit
        ERRShiftLoading
        ERRNoValPGForSalePG
        ERRNoTicket
        ERRNoTaxRate
        ERRNoPrice
        ERRSaleInsert
        ERRSaleMoreInfoInsert
        ERRNoPayment
        EPayment
        ERRPaymentInsert
        ERRTransactionUpdate
        ERRTransactionInsert
        ERRNoSender
        ESubject
        ERRNoServer
        ERRNoReceiver
    End Enum

    ''' <summary>
    ''' Filled by CheckIfAllIsOK through FindCompany; MakeShifts, OpenShift, CloseShift and the mail
    ''' methods all read its code and mail settings.
    ''' </summary>
    Public Company As New GCompany
    Public MDataBaseName As String
    ''' <summary>
    ''' Replaced in Init by the data layer's error object, so it reflects the data layer after Init.
    ''' </summary>
    Public GlobalError As GError
    ''' <summary>
    ''' Loaded by OpenShift from the lock key; its codes then name the cash state and the local
    ''' shift file that CloseShift deletes.
    ''' </summary>
    Public CashDesk As New GCashDesk
    Public MMessage As New GMMessage
    ''' <summary>
    ''' Created only in CheckIfAllIsOK, so GetRides needs that check to have passed first.
    ''' </summary>
    Public GICRide As GGICRide
    Public PriceGroup As New GBBoolean
    ''' <summary>
    ''' CashDeskModel and User come from the ini file in Init; OpenShift refuses to open a shift
    ''' while either is empty.
    ''' </summary>
    Public CashDeskModel As New GBString
    Public User As New GBString


    ''' <summary>
    ''' Becomes True once the shared "GESKI" invoice is found, so AddRides skips that lookup for
    ''' later customers in the same run.
    ''' </summary>
    Private existInv As Boolean = False
    ''' <summary>
    ''' Cache of already invoiced rides, loaded on the first AtFirstRide customer in GetRides and
    ''' reused for every later one; it is not reloaded after AddRides inserts rides during the same
    ''' run.
    ''' </summary>
    Private invoicedRides As GGenericCollection(Of GInvoiceRide) = Nothing

    ''' <summary>
    ''' Upper bound of the ride search, set by Init to the last millisecond of the run day; for a
    ''' run on any day it is 23:59:59.999 of that day.
    ''' </summary>
    Public EndDate As Date

    ''' <summary>
    ''' Sets the global config before anything else reads it; the GError made here only lasts until
    ''' Init replaces it.
    ''' </summary>
    Public Sub New()
        GGlobal.Config = New GBasic.GConfig
        Me.GlobalError = New GError

    End Sub

    ''' <summary>
    ''' Reads from message group 1, using the enum's integer value as the message number.
    ''' </summary>
    Public Function GetMessage(ByVal code As ELabel) As String
        GetMessage = MMessage.FindMessage(1, CInt(code))
    End Function

    ''' <summary>
    ''' Starts the data, sale and SD control layers in that order, each only if the ones before
    ''' succeeded, then reads settings, opens a log and loads the message base. GetMessage and the
    ''' log are needed by every later method, so this must run first.
    ''' </summary>
    Public Function Init() As Boolean
        Dim result As Boolean = True
        Dim value As String = String.Empty

        result = GGlobal.MyGData.GD.Init()
        Me.GlobalError = GGlobal.MyGData.GD.Error

        If result Then result = GGlobal.MyGSale.GSL.Init()

        If result Then result = GGlobal.MyGSDControl.GGSDC.Init()

        ' The result of Config.Init is not checked; values are only assigned when ReadString
        ' returns True, so on failure User and CashDeskModel stay empty and OpenShift later stops
        ' the run.
        If result Then Config.Init(MyGBasic.GB.GPath & "\ini\GUIInvoicing.ini")

        If result Then
            If Config.ReadString("Adjustment", "CashDeskModel", "", value) Then CashDeskModel.Value = value
            If Config.ReadString("Adjustment", "User", "", value) Then User.Value = value
        End If

        If result Then
            GGlobal.Log = New GLogFile
            ' The log folder is named from the run time to the minute followed by a literal "00",
            ' so each run in a different minute gets its own log, while two runs in the same
            ' minute share one path.
            GGlobal.Log.Init(MyGBasic.GB.GPath & "\History\InvoiceRide\" & Now.ToString("yyyyMMddHHmm") & "00\log.txt")
        End If

        If result Then
            ' A failed message base is logged with a fixed text, since GetMessage cannot work
            ' without it.
            result = Me.MMessage.Init(MyGBasic.GB.G7Path & "\Message\GMGRideShiftMaker.mdb")
            If Not result Then
                GGlobal.Log.Log("Ouverture de la base de message échouée", True, True)
            End If
        End If

        ' Set even when Init fails. Example: a run at 10:15 gives today at 23:59:59.999, and
        ' SaveShiftDate then stores the next day at midnight.
        EndDate = Today.AddDays(1).AddMilliseconds(-1)

        Init = result

    End Function

    ''' <summary>
    ''' Checks in order that the company exists, the season is current, and ride contracts are
    ''' allowed with a ride data module present; the first failure is logged and returns False.
    ''' </summary>
    Public Function CheckIfAllIsOK() As Boolean


        If Not GGlobal.MyGData.GD.FindCompany(GGlobal.MyGData.GD.CompanyCode, Company) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRCompany), True, True)
            Return False
        End If

        If Not GGlobal.MyGBasic.GB.IsSeasonCurrent Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ErrCurrentSeason), True, True)
            Return False
        End If

        ' GICRide is built and initialised only on this branch; a company without the
        ' "SFRideContract" permission or without GDCRide stops here.
        If Company.Allow("SFRideContract") And Not (GGlobal.MyGData.GD.GDCRide Is Nothing) Then
            GICRide = New GGICRide
            If Not GICRide.Init(Company.Code) Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ErrPPUDatabase), True, True)
                Return False
            End If
        Else
            GGlobal.Log.Log(Me.GetMessage(ELabel.ErrPPUNotAllowed), True, True)
            Return False
        End If




        Return True
    End Function

    ''' <summary>
    ''' Opens one shift, processes each valid B2B customer in its own transaction, then closes the
    ''' shift and logs the grand total; startDate, when not null, can pull each customer's start
    ''' back to an earlier day.
    ''' </summary>
    Public Function MakeShifts(ByVal accountingDate As GBDate, ByVal startDate As GBDate) As Boolean
        Dim contractCustomerList As List(Of GContractCustomer) = CollectB2Bs()
        Dim InsertedAmount As Decimal
        Dim res As Boolean

        ' No eligible customer returns False before a shift is opened.
        If contractCustomerList Is Nothing OrElse contractCustomerList.Count = 0 Then Return False

        ' Any failure inside the loop returns before CloseShift, so the shift opened here stays
        ' open for that run.
        If Not OpenShift(accountingDate) Then Return False

        InsertedAmount = 0
        For Each contractCustomer In contractCustomerList
            Dim saleAmount As Decimal = 0


            GGlobal.Log.Log("----------------------------------------------------------", True, True)

            GGlobal.Log.Log(Me.GetMessage(ELabel.EB2B) & contractCustomer.Code.Value & " " & contractCustomer.Name.Value, True, True)

            ' The follow-up record holds where the previous run stopped for this customer.
            Dim shiftFollowUp As GShiftMakerFollowUp = GetShiftMakerFollowUp(contractCustomer)
            If shiftFollowUp Is Nothing Then Return False

            ' Without a saved follow-up the config StartDate is used. If startDate is set and
            ' lastDate is later, startDate wins: a saved date of day 5 with startDate day 3
            ' searches rides from day 3.
            Dim lastDate As GBDate = Me.GetLastDate(shiftFollowUp)

            If Not startDate.DateIsNull AndAlso lastDate.IsSupTo(startDate) Then lastDate = New GBDate(startDate.Value)

            GGlobal.Log.Log(Me.GetMessage(ELabel.ERideFrom) & lastDate.Value.ToShortDateString() & Me.GetMessage(ELabel.ERideTo) & EndDate.ToShortDateString() & "]", True, True)

            Dim contractFollowUp As GContractFollowup = GetContractFollowUp(contractCustomer)
            If contractFollowUp Is Nothing Then Return False

            GGlobal.Log.Log(IIf(contractFollowUp.Contract.InvoiceMode = IRide.RideForInvoicingModeEnum.AtFirstRide, Me.GetMessage(ELabel.EInvoicingAtFirstRide), Me.GetMessage(ELabel.EInvoicingPerUsedDay)), True, True)

            ' Rides are read before the transaction begins; only the writes below are inside it.
            Dim rideViews As GCollectionGRideView = GetRides(contractCustomer, contractFollowUp, lastDate)
            If Not BeginTrans() Then Return False

            ' Valorisation price groups are required even when the customer has no rides, so a
            ' customer without any mapping stops the whole run.
            Dim valPGs As GCollectionGPriceGroup = getValPriceGroups(contractCustomer, contractFollowUp.Contract)
            If valPGs Is Nothing OrElse valPGs.Count = 0 Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ErrNoValorizationPG) & contractCustomer.Name.Value, True, True)
                EndTrans(False)
                Return False
            End If

            ' With no rides res stays True, so the follow-up date still moves forward and the next
            ' run does not search this period again.
            res = True
            If Not rideViews Is Nothing AndAlso rideViews.Count > 0 Then
                res = AddSales(contractCustomer, rideViews, valPGs, saleAmount)
                If res Then res = AddRides(rideViews, contractFollowUp.Contract.InvoiceMode)
            End If

            ' The same res goes to both layers through EndTrans, so the sale and invoicing writes
            ' and the follow-up date end with one outcome.
            If res Then res = SaveShiftDate(shiftFollowUp)
            ' A failure to end the transaction and a failed customer both stop the run; the amount
            ' is added to the total only after a successful end.
            If Not EndTrans(res) Then Return False
            If Not res Then Return False

            GGlobal.Log.Log(Me.GetMessage(ELabel.EB2B) & contractCustomer.Code.Value & " " & contractCustomer.Name.Value & " " & Me.GetMessage(ELabel.EInsertedAmount) & GGlobal.MyGData.GD.MainCurrency.FormatCurr(CDbl(saleAmount)), True, True)
            InsertedAmount += saleAmount
        Next

        ' Runs only after every customer succeeded.
        If Not CloseShift(accountingDate) Then Return False

        GGlobal.Log.Log(Me.GetMessage(ELabel.ETotalAmount) & GGlobal.MyGData.GD.MainCurrency.FormatCurr(CDbl(InsertedAmount)), True, True)

        Return True

    End Function

    ''' <summary>
    ''' Ends the GSale transaction first, then the GInvoicing one, passing the same outcome to each;
    ''' a GSale failure returns at once without the GInvoicing call.
    ''' </summary>
    Private Function EndTrans(ByVal result As Boolean) As Boolean
        Dim res As Boolean

        res = True
        res = GGlobal.MyGSale.GSL.EndTransaction(result)
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRGSaleET), True, True)
            Return False
        End If

        res = GGlobal.MyGInvoicing.GI.EndTransaction(result)
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRGInvoicingET), True, True)
            Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' Begins GSale then GInvoicing; the pair must match EndTrans, which ends them in the same
    ''' order.
    ''' </summary>
    Private Function BeginTrans() As Boolean
        Dim res As Boolean

        res = True
        res = GGlobal.MyGSale.GSL.BeginTransaction()
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRGSaleBT), True, True)
            Return False
        End If

        res = GGlobal.MyGInvoicing.GI.BeginTransaction()
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRGInvoicingBT), True, True)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Keeps only customers marked valid that have a ride contract code; returns Nothing, not an
    ''' empty list, after logging when none qualify or the lookup fails.
    ''' </summary>
    Private Function CollectB2Bs() As List(Of GContractCustomer)
        Dim sourceList As New List(Of GContractCustomer)
        Dim resultList As New List(Of GContractCustomer)

        If GGlobal.MyGData.GD.FindAllContractCustomer(Me.Company.Code, sourceList) Then
            For Each item As GContractCustomer In sourceList
                ' The condition needs both a non-empty RideContract_Code and Valid set; either
                ' missing drops the customer.
                If Not String.IsNullOrEmpty(item.RideContract_Code.Value) AndAlso item.Valid.Value Then
                    resultList.Add(item)
                End If
            Next
        End If

        If resultList.Count = 0 Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoB2B), True, True)
            Return Nothing
        End If

        Return resultList
    End Function

    ''' <summary>
    ''' Loads the follow-up row for the customer's company and code; its ExistInDB flag later
    ''' chooses between Update and AddNew.
    ''' </summary>
    Private Function GetShiftMakerFollowUp(ByVal B2B As GContractCustomer) As GShiftMakerFollowUp
        Dim result As New GShiftMakerFollowUp

        If result.Init(B2B.CompanyCode, B2B.Code) Then Return result

        GGlobal.Log.Log(Me.GetMessage(ELabel.ErrShiftFollowUp) & B2B.Name.Value, True, True)
        Return Nothing
    End Function

    ''' <summary>
    ''' Stores the day after EndDate at midnight as the next start. Example: EndDate at 23:59:59.999
    ''' of day 10 plus one day gives day 11 at 23:59:59.999, cut to day 11 at 00:00.
    ''' </summary>
    Private Function SaveShiftDate(ByVal smfu As GShiftMakerFollowUp) As Boolean
        Dim newDate As Date = EndDate.AddDays(1)

        smfu.LastShiftDate.Value = New Date(newDate.Year, newDate.Month, newDate.Day)

        ' A new customer gets a row inserted; an existing one has its row updated.
        If smfu.ExistInDB Then
            Return smfu.Update()
        Else
            Return smfu.AddNew()
        End If


    End Function

    ''' <summary>
    ''' Returns the follow-up's own GBDate object when a row exists, otherwise the configured global
    ''' start date.
    ''' </summary>
    Private Function GetLastDate(ByVal smfu As GShiftMakerFollowUp) As GBDate
        If smfu.ExistInDB Then
            Return smfu.LastShiftDate
        Else
            Return GGlobal.MyGData.GD.GDConfig.StartDate
        End If
    End Function

    ''' <summary>
    ''' Builds the invoice-ride row attached to detail 1 of the shared "GESKI" invoice; the
    ''' permission id and card serial identify the ride.
    ''' </summary>
    Private Function makeInvoiceRide(ByVal rideView As GRideView, ByVal mode As IRide.RideForInvoicingModeEnum) As GInvoiceRide
        Dim result As New GInvoiceRide

        result.CompanyCode.Value = "GESKI"
        result.Invoice_Code.Value = "GESKI"
        result.InvoiceDetail_Num = 1
        result.PermissionId.Value = rideView.PermissionId

        ' AtFirstRide stores a null ride date, so one row covers a card and permission on all
        ' days; per-used-day mode stores the ride date, so each day is its own row. GetRides
        ' searches with the same rule.
        If mode = IRide.RideForInvoicingModeEnum.AtFirstRide Then
            result.RideDate.SetDateNull()
        Else
            result.RideDate.Value = rideView.RideDate
        End If
        result.SerialNumber.Value = rideView.CardSerialNumber

        Return result
    End Function

    ''' <summary>
    ''' Makes sure the shared "GESKI" invoice exists as the parent row, then inserts one invoice
    ''' ride per ride view; the first failure returns False so MakeShifts ends the transaction with
    ''' a failed outcome.
    ''' </summary>
    Private Function AddRides(ByVal rideViews As GCollectionGRideView, ByVal mode As IRide.RideForInvoicingModeEnum) As Boolean
        Dim result As Boolean
        Dim invoice As GInvoice
        Dim invoiceRide As GInvoiceRide
        Dim rideView As GRideView

        ' The lookup happens once per run at most while the invoice is found; when it is missing
        ' it is created here inside the current transaction.
        If Not existInv Then
            invoice = New GInvoice
            If GGlobal.MyGInvoicing.GI.FindInvoice(New GBString("GESKI"), New GBString("GESKI"), invoice) Then
                existInv = True
            Else
                If Not InsertInvoiceForForeignKey() Then
                    GGlobal.Log.Log(Me.GetMessage(ELabel.ERRInvoiceRideFK), True, True)
                    Return False
                End If
            End If
        End If

        ' Rides are inserted in collection order and the loop stops at the first rejected insert.
        For Each rideView In rideViews
            invoiceRide = New GInvoiceRide
            invoiceRide = Me.makeInvoiceRide(rideView, mode)

            If Not invoiceRide.AddNew() Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRInvoiceRideInsert), True, True)
                Return False
            End If
        Next

        Return True


    End Function

    ''' <summary>
    ''' Creates the "GESKI" invoice for the "GESKI" customer with all amounts at zero, no dates,
    ''' validated status and contract-adjustment type, purely so invoice rides have a parent row.
    ''' </summary>
    Private Function InsertInvoiceForForeignKey() As Boolean
        Dim invoice As New GInvoice


        invoice.Adjustment.Value = True
        invoice.AdjustmentAmount.Value = 0
        invoice.Code.Value = "GESKI"
        invoice.Comment.Value = "Cette facture sert de foreign key pour la génération des position de caisses"
        invoice.CompanyCode.Value = "GESKI"
        invoice.ContractCustomer_Code.Value = "GESKI"
        invoice.ContractCustomer_CompanyCode.Value = "GESKI"
        invoice.ContractDiscount.Value = 0
        invoice.CreationDate.SetDateNull()
        invoice.CreditAmount.Value = 0
        invoice.CreditAmountRest.Value = 0
        invoice.CurrencyCode.Value = GGlobal.MyGData.GD.GDConfig.MainCurrency_Code.Value
        invoice.DetailAmount.Value = 0
        invoice.DetailPresentation = GInvoicing.GDeclaration.EIDetailPresentation.ByPease
        invoice.EDComment.Value = String.Empty
        invoice.Edit.Value = True
        invoice.EndDate.SetDateNull()
        invoice.ExternalRef.Value = String.Empty
        invoice.ExtraDiscount.Value = 0
        invoice.Group_Code.Value = String.Empty
        invoice.Group_CompanyCode.Value = String.Empty
        invoice.Group_Type.Value = String.Empty
        invoice.IDateMode = GInvoicing.GDeclaration.EIDateMode.Invoice
        invoice.InformationAmount.Value = 0
        invoice.InvoiceAmount.Value = 0
        invoice.InvoiceAmountTotal.Value = 0
        invoice.Irrecoverable.Value = True
        invoice.IrrecoverableDate.SetDateNull()
        invoice.IsAlreadySent.Value = True
        invoice.IType = GInvoicing.GDeclaration.EInvoiceType.AdjustmentContract
        invoice.LimitVoucher.Value = False
        invoice.MoreInfo.Value = False
        invoice.PartialPayment.Value = 0
        invoice.PaymentAmountRest.Value = 0
        invoice.PaymentAmountTotal.Value = 0
        invoice.PaymentDate.SetDateNull()
        invoice.PPComment.Value = String.Empty
        invoice.PriceGroup.Value = False
        invoice.Rollup = GInvoicing.GDeclaration.EIRollup.F
        invoice.SaleAmount.Value = 0
        invoice.SalePayDetailAmount.Value = 0
        invoice.SaveSaleAmount.Value = False
        invoice.StartDate.SetDateNull()
        invoice.Status = GInvoicing.GDeclaration.EInvoiceStatus.Validated
        invoice.TaxAmount.Value = 0
        invoice.TaxInformationAmount.Value = 0
        invoice.TermPayDetailAmount.Value = 0
        invoice.TotalsPresentation = GInvoicing.GDeclaration.EITotalsPresentation.Compact
        invoice.ValidationDate.SetDateNull()


        ' Uses the raw insert with this fully filled object.
        Return GGlobal.MyGInvoicing.GI.InsertInvoiceRaw(invoice)

    End Function

    ''' <summary>
    ''' Pairs the customer with its ride contract, found by the customer's ride contract company
    ''' code and code; a missing contract logs and returns Nothing.
    ''' </summary>
    Private Function GetContractFollowUp(ByVal ContractCustomer As GContractCustomer) As GContractFollowup
        Dim result As New GContractFollowup

        result.ContractCustomer = ContractCustomer
        If Not GGlobal.MyGData.GD.GDCRide.FindContract(result.ContractCustomer.RideContract_CompanyCode, result.ContractCustomer.RideContract_Code, result.Contract) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRContract) & ContractCustomer.Code.Value, True, True)
            Return Nothing
        End If

        Return result
    End Function

    ''' <summary>
    ''' Maps each sale price group of the contract to its valorisation price group, keyed
    ''' "company|code" of the sale group. Example: sale group ("C1","ADU") valued by group "VAL"
    ''' gives key "C1|ADU" holding VAL; AddSales uses the same key built from the ride.
    ''' </summary>
    Private Function getValPriceGroups(ByVal b2b As GContractCustomer, ByVal contract As GDCRide.GContract) As GData.GCollectionGPriceGroup
        Dim result As New GCollectionGPriceGroup
        Dim res As Boolean
        Dim salePriceGroups As GBasic.GCollectionGCodeAndCompany
        Dim salePriceGroup As GBasic.GCodeAndCompany
        Dim valPG As GCodeAndCompany
        Dim pg As GPriceGroup = Nothing
        Dim saleRec As GDCRide.GContractSalePriceGroup

        salePriceGroups = New GBasic.GCollectionGCodeAndCompany
        ' The list call's result is not checked; an empty list simply yields an empty map.
        res = contract.GetSalePriceGroupeList(salePriceGroups)
        For Each salePriceGroup In salePriceGroups
            ' Sale groups without a valorisation mapping, or whose valorisation group cannot be
            ' loaded, are skipped without a log.
            valPG = contract.ValorisationPriceGroup(New GBString(salePriceGroup.CompanyCode), New GBString(salePriceGroup.Code))
            If Not IsNothing(valPG) Then
                pg = New GData.GPriceGroup
                res = (GGlobal.MyGData.GD.FindPriceGroup(New GBString(valPG.CompanyCode), New GBString(valPG.Code), pg))
                If res Then
                    result.Add(pg, salePriceGroup.CompanyCode & "|" & salePriceGroup.Code)
                End If
            End If
        Next
        Return result

    End Function

    ''' <summary>
    ''' Finds the customer's rides between startDate and EndDate that have no invoice ride yet;
    ''' always returns a collection, empty when nothing applies.
    ''' </summary>
    Private Function GetRides(ByVal ContractCustomer As GContractCustomer, ByVal contractFU As GContractFollowup, ByVal startDate As GBDate) As GCollectionGRideView
        Dim result, resultValidated As GCollectionGRideView
        Dim ride As GRideView
        Dim invoiceRide As GInvoiceRide
        Dim searchDate As GBDate
        Dim filters As GCollectionGRideFilter

        ' Filters come from the contract through GICRide; zero filters means the customer has
        ' nothing to search for.
        filters = Me.GICRide.InitializeFilters(ContractCustomer.CompanyCode, ContractCustomer.Code, contractFU)
        GGlobal.Log.Log(Me.GetMessage(ELabel.ESalesForB2B) & " " & ContractCustomer.Code.Value & " : " & filters.Count, True, True)
        If filters.Count = 0 Then
            Return New GCollectionGRideView
        End If

        ' In AtFirstRide mode, sales already invoiced are dropped from the filters before the ride
        ' query.
        If contractFU.Contract.InvoiceMode = IRide.RideForInvoicingModeEnum.AtFirstRide Then
            If invoicedRides Is Nothing Then
                Dim contractCustomerInter As New GContractCustomer

                contractCustomerInter.Code.Value = "GESKI"
                contractCustomerInter.CompanyCode.Value = "GESKI"
                ' Invoiced rides are read once for the pseudo customer "GESKI"/"GESKI", the
                ' customer of the shared invoice, and kept in the field cache.
                invoicedRides = GGInvoicing.GetAllInvoiceRides(contractCustomerInter)
            End If
            filters = Me.GetUnInvoicedSales(filters, invoicedRides)
            GGlobal.Log.Log(Me.GetMessage(ELabel.ENotInvoicedSales) & " " & ContractCustomer.Code.Value & " : " & filters.Count, True, True)
        End If

        If filters.Count = 0 Then
            Return New GCollectionGRideView
        End If

        ' The access-control query uses the contract's invoicing mode, so it returns rides in the
        ' same shape makeInvoiceRide later stores.
        resultValidated = GAccessControl.CurrentAccessControl.GetRideForInvoicing(Me.Company.Code.Value, startDate.Value, Me.EndDate, contractFU.Contract.InvoiceMode, filters)
        result = New GCollectionGRideView

        For Each ride In resultValidated
            invoiceRide = New GInvoiceRide

            ' The search date follows the rule in makeInvoiceRide: null for AtFirstRide, the ride
            ' date otherwise.
            If contractFU.Contract.InvoiceMode = IRide.RideForInvoicingModeEnum.AtFirstRide Then
                searchDate = New GBDate
                searchDate.SetDateNull()
            Else
                searchDate = New GBDate(ride.RideDate)
            End If

            ' Rides that already have an invoice ride are skipped; only the others are returned.
            If invoiceRide.FindFromRide(searchDate, New GBString(ride.CardSerialNumber), New GBString(ride.PermissionId)) Then
            Else
                result.Add(ride)
            End If


        Next

        If Not result Is Nothing Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ENotInvoicedRides) & " " & ContractCustomer.Code.Value & " : " & result.Count, True, True)
        End If

        Return result
    End Function

    ''' <summary>
    ''' Keeps filters whose key is absent from the invoiced-ride collection.
    ''' </summary>
    Private Function GetUnInvoicedSales(ByVal Sales As GCollectionGRideFilter, ByVal invoicedRides As GGenericCollection(Of GInvoiceRide)) As GCollectionGRideFilter
        Dim result As New GCollectionGRideFilter
        Dim sale As GRideFilter
        Dim id As String = ""
        Dim searchDate As New GBDate
        Dim sdate As String

        searchDate.SetDateNull()
        ' The null date's short-date text is used because AtFirstRide invoice rides carry a null
        ' ride date, so every key shares this same first part.
        sdate = searchDate.Value.ToShortDateString()
        For Each sale In Sales
            ' Key shape is date text, card serial and permission id joined by "-".
            id = sdate & "-" & sale.CardSerialNumber & "-" & sale.PermissionId
            If invoicedRides.ExistItem(id) Then
            Else
                result.Add(sale)
            End If
        Next

        Return result
    End Function

    ''' <summary>
    ''' Decodes the permission id with the access-control module and returns only the control
    ''' number; the decoded serial is discarded.
    ''' </summary>
    Private Function GetControlNumber(ByVal PermissionId As String) As Integer
        Dim Serial As Integer
        Dim ControlNum As Integer

        GAccessControl.CurrentAccessControl.DecodePermissionId(PermissionId, Serial, ControlNum)

        Return ControlNum
    End Function

    ''' <summary>
    ''' Requires User and CashDeskModel from the ini file, loads the cash desk from the machine lock
    ''' key, logs the shift identity, then reuses the current cash state or creates one.
    ''' </summary>
    Private Function OpenShift(ByVal accountingDate As GBDate) As Boolean
        Dim res As Boolean
        Dim mess As String

        If String.IsNullOrEmpty(User.Value) Or String.IsNullOrEmpty(CashDeskModel.Value) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRUserAndPOSNotSet), True, True)
            Return False
        End If

        res = True
        Dim lockKey As New GBString

        ' The cash desk lookup only runs if the lock key was obtained; its result is then replaced
        ' by the cash-state check below.
        res = GGlobal.MyGBasic.GB.LockKey(lockKey)
        If res Then
            res = GGlobal.MyGData.GD.FindCashDeskWithLockKey(Me.Company.Code, lockKey, Me.CashDesk)
        End If

        Dim message As String

        ' Placeholders 0 to 4 are company, cash desk company, user, cash desk model and cash desk
        ' code; 5 is the accounting date.
        mess = GetMessage(ELabel.EShift) & " [{0}-{1}-{2}-{3}-{4}], " & Me.GetMessage(ELabel.EAccountingDate) & "=[{5}]"

        message = String.Format(mess, Company.Code.Value, CashDesk.CompanyCode.Value, User.Value, CashDeskModel.Value, CashDesk.Code.Value, accountingDate.DateFormatString())
        GGlobal.Log.Log(message, True, True)

        ' An existing current cash state is accepted as the shift to use and counts as success.
        res = GGlobal.MyGSale.GSL.GetCurrentSCashState(Company.Code, User, CashDeskModel, CashDesk.Code)

        If res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.EShiftAlreadyExists), True, True)
            Return True
        End If

        ' Otherwise the result of creating the cash state is the method's result.
        Return GGlobal.MyGSale.GSL.CreateCurrentSCashState(Company.Code, User, CashDeskModel, CashDesk.Code)

    End Function

    ''' <summary>
    ''' Stops the cash desk for the accounting date, loads its cash state into accounting for the
    ''' company, then deletes the local shift database file; any failure logs and returns False
    ''' before the file is touched.
    ''' </summary>
    Private Function CloseShift(ByVal accountingDate As GBDate) As Boolean
        Dim res As Boolean
        Dim collectionGSCash As GCollectionGSCashState
        Dim fileName As String

        res = GGlobal.MyGSale.GSL.StopCashDesk(accountingDate)
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRShiftClosing), True, True)
            Return False
        End If
        GGlobal.MyGSale.GSL.DisconnectSCashState()

        collectionGSCash = New GCollectionGSCashState
        ' The single current cash state is wrapped in a collection keyed by its InternalRef, as
        ' LoadSCashStates takes a collection.
        collectionGSCash.Add(GGlobal.MyGSale.GSL.SCashState, GGlobal.MyGSale.GSL.SCashState.InternalRef.Value)

        Dim countTickets As Integer
        Dim countUnits As Integer
        Dim countFacts As Integer
        Dim countPayments As Integer

        ' Accounting is initialised per company right before loading; the counts filled by
        ' LoadSCashStates are not used afterwards.
        res = GGlobal.MyGAccount.GA.Init(Company.Code)
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRAccountingInit), True, True)
            Return False
        End If
        res = GGlobal.MyGAccount.GA.LoadSCashStates(collectionGSCash, Company.AutomaticMoreInfoCancel.Value, countTickets, countUnits, countFacts, countPayments)
        If Not res Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRShiftLoading), True, True)
            Return False
        End If

        GGlobal.MyGSale.GSL.DisconnectSCashState()
        ' File name is built from company, cash desk company, user, model and cash desk code, the
        ' same identity logged by OpenShift.
        fileName = GGlobal.MyGBasic.GB.GPath & "\Db\" & Me.Company.Code.Value & "\" & CashDesk.CompanyCode.Value & "-" & User.Value & "-" & CashDeskModel.Value & "-" & CashDesk.Code.Value & ".mdb"
        If GGlobal.MyGBasic.GB.FileIsAccessible(fileName, False) Then
            Kill(fileName)
        End If

        Return res

    End Function

    ''' <summary>
    ''' For each ride writes a sale line, its extra-info lines and a term-payment line, fills the
    ''' current transaction line with that amount, and opens the next transaction line. saleAmount
    ''' returns the sum of ride prices: rides priced 40 and 35 give 75.
    ''' </summary>
    Private Function AddSales(ByVal b2b As GContractCustomer, ByVal rideViews As GCollectionGRideView, ByVal valPG As GCollectionGPriceGroup, ByRef saleAmount As Decimal) As Boolean
        Dim sale As New GSOperation
        Dim paymentAmountLabel As String = String.Empty
        Dim res As Boolean
        Dim pg As GPriceGroup
        Dim ticket As GTicket
        Dim nit As New GBString
        Dim smi As GSSaleMoreInfo
        Dim paymentType As GPaymentType
        Dim price As GBDouble
        Dim amount As GBDouble
        Dim paymentLabel As String
        Dim rideView As GRideView
        Dim taxRate As GBDouble
        Dim opT As GSOperation
        Dim lastOpT As GSOperation
        Dim hasLastOpT As Boolean

        ticket = New GTicket
        pg = New GPriceGroup

        ' The last stored operation gives the starting numbers; with none, a first transaction
        ' line with InternalRef 1 and TransactionCode 1 is created.
        lastOpT = New GSOperation
        hasLastOpT = GGlobal.MyGSale.GSL.FindLastOperation(lastOpT)
        If hasLastOpT Then
            sale.TransactionCode = lastOpT.TransactionCode + 1
            sale.InternalRef = lastOpT.InternalRef
        Else
            lastOpT.InternalRef = 1
            lastOpT.TransactionCode = 1
            lastOpT.OperationType = GSale.GDeclaration.EOperation.Transaction
            lastOpT.Quantity = 0
            lastOpT.Amount.Value = 0
            lastOpT.Amountlabel.Value = ""
            lastOpT.Voucher.Value = ""
            lastOpT.ContractCustomerCode.Value = b2b.Code.Value
            lastOpT.MakeTransactionLabel(False, False, b2b)
            GGlobal.MyGSale.GSL.AddNewUpdateSOperation(lastOpT)
            sale.InternalRef = lastOpT.InternalRef
            sale.TransactionCode = 1
        End If

        ' saleAmount is reset, so the caller's value is replaced, not added to.
        saleAmount = 0
        'Pour chaque course créer une vente positive (element 0)
        For Each rideView In rideViews
            ' Numbering from a fresh start: ride 1 gets sale 2 and payment 3, transaction 1 is
            ' updated, transaction 4 is opened with code 2; ride 2 then gets 5, 6, updates 4 and
            ' opens 7 with code 3.
            sale.InternalRef += 1
            sale.OperationType = GSale.GDeclaration.EOperation.Sale
            sale.MainCurrencyCode.Value = GGlobal.MyGData.GD.MainCurrency.Code.Value
            sale.CurrencyCode.Value = sale.MainCurrencyCode.Value
            sale.StartValidityDate.Value = rideView.RideDate
            sale.EndValidityDate.Value = sale.StartValidityDate.Value

            sale.TicketCompanyCode.Value = Me.Company.Code.Value
            ' The ride's own price group must have a valorisation group in valPG; a missing key
            ' stops the customer.
            If valPG.ExistItem(rideView.PriceGroupCompanyCode & "|" & rideView.PriceGroupCode) Then
                pg = valPG.Item(rideView.PriceGroupCompanyCode & "|" & rideView.PriceGroupCode)
            Else
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoValPGForSalePG) & rideView.PriceGroupCode & Me.GetMessage(ELabel.EB2B) & b2b.Name.Value, True, True)
                Return False
            End If
            sale.PriceGroupCode.Value = pg.Code.Value

            sale.TicketCode.Value = rideView.TicketCode
            sale.Usage = rideView.Usage
            ticket = New GTicket
            ' Ticket is found by code and usage; its minimum unit, label and tax code feed the
            ' sale line.
            res = GGlobal.MyGData.GD.FindTicketWithoutKey(Me.Company.Code, sale.TicketCode, sale.Usage, ticket)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoTicket) & rideView.TicketCode & rideView.Usage.ToString(), True, True)
                Return False
            End If

            sale.TicketMinUnit = ticket.MinUnit
            sale.TicketLabel.Value = ticket.Label.Value
            sale.Label.Value = sale.TicketLabel.Value & " - " & pg.Label.Value & " - " & sale.StartValidityDate.DateFormatString

            taxRate = New GBDouble
            ' Tax rate and price below are both taken at the ride date, so rides on different days
            ' can get different values.
            res = GGlobal.MyGData.GD.FindTaxRate(ticket.Tax_CompanyCode, ticket.TaxCode, sale.StartValidityDate, taxRate)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoTaxRate) & ticket.TaxCode.Value & " (" & sale.StartValidityDate.DateFormatString & ")", True, True)
                Return False
            End If
            sale.TaxRate.Value = taxRate.Value

            price = New GBDouble
            ' The price comes from the valorisation price group in the main currency, not from the
            ' ride's own group.
            res = pg.FindPriceWithDate(ticket, rideView.Usage, GGlobal.MyGData.GD.MainCurrency.Code, sale.StartValidityDate, price, True)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoPrice) & ticket.Code.Value & ticket.MinUnit.ToString & " [" & pg.Code.Value & "]  [" & sale.StartValidityDate.DateFormatString & "]", True, True)
                Return False
            End If

            ' Each ride is sold once at that price, and the same price is added to saleAmount.
            sale.Amount.Value = price.Value
            sale.Quantity = 1
            saleAmount += sale.Amount.Value

            sale.TicketPrice.Value = price.Value
            sale.CurrencyAmount.Value = price.Value

            ' Control and first ticket numbers both come from the permission id.
            sale.NumControlTicket = Me.GetControlNumber(rideView.PermissionId)
            sale.NumFirstTicket = sale.NumControlTicket

            sale.Voucher.Value = rideView.Voucher

            sale.ContractCustomerCode.Value = b2b.Code.Value
            ' The same sale object is reused for the payment line below, so fields not reset
            ' there, such as ticket code, usage, dates, voucher and control numbers, are written
            ' again on the payment.
            paymentAmountLabel = GGlobal.MyGData.GD.MainCurrency.FormatCurr(sale.Amount.Value)
            sale.Amountlabel.Value = paymentAmountLabel
            res = GGlobal.MyGSale.GSL.AddNewUpdateSOperation(sale)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRSaleInsert), True, True)
                Return False
            End If

            ' Extra info lines store the card serial ("CTNUM") and permission id ("UPID"); a third
            ' ("PSRNM") is added only when MakePSNR returns text.
            smi = New GSale.GSSaleMoreInfo
            smi.Code.Value = "CTNUM"
            smi.Info.Value = rideView.CardSerialNumber
            smi.NumOrder = 1
            smi.Quantity = 1
            smi.Store.Value = True
            res = sale.AddNewSSaleMoreInfo(smi)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRSaleMoreInfoInsert), True, True)
                Return False
            End If

            smi = New GSale.GSSaleMoreInfo
            smi.Code.Value = "UPID"
            smi.Info.Value = rideView.PermissionId
            smi.NumOrder = 1
            smi.Quantity = 1
            smi.Store.Value = True
            res = sale.AddNewSSaleMoreInfo(smi)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRSaleMoreInfoInsert), True, True)
                Return False
            End If

            Dim psnr As String
            psnr = GGlobal.MyGSDControl.GGSDC.MakePSNR(rideView.PermissionId, rideView.CardSerialNumber)
            If Not String.IsNullOrEmpty(psnr) Then
                smi = New GSale.GSSaleMoreInfo
                smi.Code.Value = "PSRNM"
                smi.Info.Value = psnr
                smi.NumOrder = 1
                smi.Quantity = 1
                smi.Store.Value = True
                res = sale.AddNewSSaleMoreInfo(smi)
                If Not res Then
                    GGlobal.Log.Log(Me.GetMessage(ELabel.ERRSaleMoreInfoInsert), True, True)
                    Return False
                End If

            End If


            'créer une position de transaction de la facture (element 2)
            sale.InternalRef += 1
            ' The payment uses the configured term payment type and the ride price, so each ride's
            ' payment equals its sale amount.
            sale.OperationType = GSale.GDeclaration.EOperation.Payment
            sale.PaymentTypeCode.Value = GGlobal.MyGData.GD.GDConfig.TermPayment_Code.Value

            paymentType = New GData.GPaymentType
            res = GGlobal.MyGData.GD.FindPaymentType(GGlobal.MyGData.GD.GDConfig.TermPayment_CompanyCode, GGlobal.MyGData.GD.GDConfig.TermPayment_Code, paymentType)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoPayment) & GGlobal.MyGData.GD.GDConfig.TermPayment_Code.Value, True, True)
                Return False
            End If
            sale.Label.Value = Me.GetMessage(ELabel.EPayment) & " " & paymentType.Label.Value
            sale.PriceGroupCode.Value = ""
            sale.CurrencyTicketPrice.Value = 0
            sale.TicketPrice.Value = 0
            sale.TicketLabel.Value = paymentType.Label.Value
            sale.Quantity = 0
            ' Quantity 0 and tax rate 0 below keep the payment line from counting as a ticket sale
            ' or taxed amount.
            sale.Amount.Value = price.Value
            sale.CurrencyAmount.Value = sale.Amount.Value
            sale.Amountlabel.Value = GGlobal.MyGData.GD.MainCurrency.FormatCurr(price.Value)
            sale.TaxRate.Value = 0
            sale.ContractCustomerCode.Value = b2b.Code.Value
            res = GGlobal.MyGSale.GSL.AddNewUpdateSOperation(sale)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRPaymentInsert), True, True)
                Return False
            End If

            'modifier la position de transaction de la facturation (element1)
            lastOpT.Amount.Value = sale.Amount.Value
            ' lastOpT still points at the current transaction line; it is updated in place with
            ' the ride's amount and a label including the voucher.
            lastOpT.Amountlabel.Value = sale.Amountlabel.Value
            lastOpT.ContractCustomerCode.Value = b2b.Code.Value
            ' The voucher from the ride view is passed so the transaction label carries it.
            lastOpT.MakeTransactionLabel(False, False, b2b, New GBString(rideView.Voucher))

            res = lastOpT.Update(True)

            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRTransactionUpdate), True, True)
                Return False
            End If

            'créer une position de transaction de la facturation (element3)
            lastOpT.InternalRef = sale.InternalRef + 1
            ' The next transaction line takes the number right after the payment and the next
            ' transaction code, then becomes the current line for the following ride.
            lastOpT.TransactionCode = sale.TransactionCode + 1
            lastOpT.OperationType = GSale.GDeclaration.EOperation.Transaction
            lastOpT.Quantity = 0
            lastOpT.Amount.Value = 0
            lastOpT.Amountlabel.Value = ""
            lastOpT.Voucher.Value = ""
            lastOpT.ContractCustomerCode.Value = b2b.Code.Value
            lastOpT.MakeTransactionLabel(False, False, b2b)
            res = GGlobal.MyGSale.GSL.AddNewUpdateSOperation(lastOpT)
            If Not res Then
                GGlobal.Log.Log(Me.GetMessage(ELabel.ERRTransactionInsert), True, True)
                Return False
            End If

            ' The sale object continues from the new transaction's numbers, keeping the sequence
            ' described above.
            sale.TransactionCode = lastOpT.TransactionCode
            sale.InternalRef = lastOpT.InternalRef


        Next

        Return True
    End Function

    ''' <summary>
    ''' Builds mail settings that attach the current log file; a missing sender, server or recipient
    ''' list is logged and returns Nothing.
    ''' </summary>
    Public Function InitMailParam(ByVal AllIsOK As Boolean) As GUI.MSMailParam
        Dim result As MSMailParam
        Dim subject As String

        result = New MSMailParam()
        result.MSMail_AttachmentName = GGlobal.Log.GetFilePath
        result.MSMail_DeliveryNotification = False
        ' Sender, server, port, SSL and login all come from the company record loaded in
        ' CheckIfAllIsOK.
        result.MSMail_From = Company.Mail.Value
        If String.IsNullOrEmpty(result.MSMail_From) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoSender), True, True)
            Return Nothing
        End If

        ' The subject, with the current date and time, also serves as the message body.
        subject = Me.GetMessage(ELabel.ESubject) & " " & Now.ToShortDateString() & " " & Now.ToShortTimeString()
        result.MSMail_Message = subject
        result.MSMail_Password = Company.MailServerPwd.Value
        result.MSMail_Port = Company.MailServerPort
        result.MSMail_Server = Company.MailServerName.Value
        If String.IsNullOrEmpty(result.MSMail_Server) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoServer), True, True)
            Return Nothing
        End If
        result.MSMail_SSL = Company.MailSSL.Value
        result.MSMail_Subject = subject

        ' Recipients depend on AllIsOK: success mails go to cashiers set for OK alerts, failure
        ' mails to those set for error alerts.
        result.MSMail_ToList = Me.GetMailToList(AllIsOK)
        If String.IsNullOrEmpty(result.MSMail_ToList) Then
            GGlobal.Log.Log(Me.GetMessage(ELabel.ERRNoReceiver), True, True)
            Return Nothing
        End If
        result.MSMail_User = Company.MailServerLogin.Value
        Return result
    End Function

    ''' <summary>
    ''' Joins the mail values of cashiers with ride mail alerts of the chosen type; an empty string
    ''' means nobody is set.
    ''' </summary>
    Private Function GetMailToList(ByVal AllIsOk As Boolean) As String
        Dim result As String = String.Empty
        Dim adt As GData.GCashier.EMailAdvertType
        Dim cashiers As List(Of GData.GCashier)
        Dim first As Boolean

        ' One flag picks exactly one alert type; cashiers are selected by that type only.
        If AllIsOk Then
            adt = GData.GCashier.EMailAdvertType.OKOnly
        Else
            adt = GData.GCashier.EMailAdvertType.ErrorOnly
        End If
        cashiers = GGlobal.MyGData.GD.GetCashiersWithRideMailAlert(Me.Company.Code, adt)

        If cashiers Is Nothing OrElse cashiers.Count = 0 Then
            Return result
        End If

        ' The first flag puts separators only between entries: two cashiers give their two mail
        ' values joined by one semicolon.
        first = True
        For Each cashier As GData.GCashier In cashiers
            If Not first Then
                result = result & ";"
            End If
            result += cashier.Mail.Value
            first = False
        Next

        Return result


    End Function


End Class
