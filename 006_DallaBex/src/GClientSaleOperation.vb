' Holds one client sale operation in memory and hands it to MSaleClient to insert, update or
' delete it, and to link MoreInfo entries to it. Its values live in GBString, GBDate, GBDouble and
' GBBoolean fields. The constructor allocates these fields and then resets them to empty strings,
' nulls, zeros and False, so a new object fails validation until the company code, cash-state
' reference and operation date are set. AddNew and Update run Mandatory first and reach
' MSaleClient only when it passes, while Delete runs no checks. Each method passes the whole
' object (Me) to the matching MSaleClient routine and returns its Boolean, and the ones that write
' also pass on the caller's GCommit.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GDevice
Imports GSale
Imports GGQuery
Imports GGCardSystem
Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute gives COM clients the registered name under which they create this class,
''' so changing it changes that name.
''' </summary>
<ProgId("GClientSaleOperation_NET.GClientSaleOperation")> Public Class GClientSaleOperation
    Private mvarCompanyCode As GBString
    Private mvarCashState_InternalRef As GBString
    ''' <summary>
    ''' A plain Double with no null state; initialization sets it to 0.
    ''' </summary>
    Private mvarInternalRef As Double 'Identifiant unique sur la base (numčro séquentiel)
    Private mvarAccountingDate As GBDate
    Private mvarOperationDate As GBDate
    Private mvarOperationType As GSale.GDeclaration.EOperation 'Mandatory
    ''' <summary>
    ''' TransactionCode, NumFirstTicket, the Short ticket fields and NumControlTicket are plain
    ''' value types with no null state, and Class_Initialize_Renamed sets each of them to 0.
    ''' </summary>
    Private mvarTransactionCode As Integer
    Private mvarNumFirstTicket As Integer
    Private mvarStartValidityDate As GBDate
    Private mvarEndValidityDate As GBDate
    ''' <summary>
    ''' Amount, RateTax, TicketPrice and TaxAmount start in the GBDouble null state through SetNull
    ''' rather than at 0, so an amount that was never set can be told apart from a zero amount.
    ''' </summary>
    Private mvarAmount As GBDouble
    Private mvarRateTax As GBDouble
    Private mvarTicketCompanyCode As GBString
    Private mvarTicketCode As GBString
    Private mvarTicketMinUnit As Short
    Private mvarTicketUsage As Short
    Private mvarTicketLabel As GBString
    Private mvarTicketQuantity As Short
    Private mvarMainCurrencyCode As GBString
    Private mvarTicketPrice As GBDouble 'If New Rate is 0 or Null Then CurrencyCode = MailnCurrencyCode and the ticket price in the rate currency uinit
    Private mvarNumControlTicket As Integer
    Private mvarPriceGroupCompanyCode As GBString
    Private mvarPriceGroupCode As GBString
    Private mvarContractCustomerCompanyCode As GBString
    Private mvarContractCustomerCode As GBString
    Private mvarVoucher As GBString
    Private mvarClientCompanyCode As GBString
    Private mvarClientCode As GBString
    ''' <summary>
    ''' Together with the next two fields, this has the same three-part shape as CompanyCode,
    ''' CashState_InternalRef and InternalRef; initialization resets the three to empty, empty and
    ''' 0.
    ''' </summary>
    Private mvarMSaleOperation_CompanyCode As GBString
    Private mvarMSaleOperation_CashStateRef As GBString
    Private mvarMSaleOperation_InternalRef As Double
    Private mvarTaxAmount As GBDouble
    Private mvarOrderCompanyCode As GBString
    Private mvarOrderCode As GBString
    ''' <summary>
    ''' Starts False; its property setter copies the incoming value in instead of replacing this
    ''' object.
    ''' </summary>
    Private mvarDeposit As GBBoolean

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Public Property CashState_InternalRef() As GBString
        Get
            CashState_InternalRef = mvarCashState_InternalRef
        End Get
        Set(ByVal value As GBString)
            mvarCashState_InternalRef = value
        End Set
    End Property

    Public Property InternalRef() As Double
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal value As Double)
            mvarInternalRef = value
        End Set
    End Property

    Public Property AccountingDate() As GBDate
        Get
            AccountingDate = mvarAccountingDate
        End Get
        Set(ByVal value As GBDate)
            mvarAccountingDate = value
        End Set
    End Property

    Public Property OperationDate() As GBDate
        Get
            OperationDate = mvarOperationDate
        End Get
        Set(ByVal value As GBDate)
            mvarOperationDate = value
        End Set
    End Property

    Public Property OperationType() As GSale.GDeclaration.EOperation
        Get
            OperationType = mvarOperationType
        End Get
        Set(ByVal value As GSale.GDeclaration.EOperation)
            mvarOperationType = value
        End Set
    End Property

    Public Property TransactionCode() As Integer
        Get
            TransactionCode = mvarTransactionCode
        End Get
        Set(ByVal value As Integer)
            mvarTransactionCode = value
        End Set
    End Property

    Public Property NumFirstTicket() As Integer
        Get
            NumFirstTicket = mvarNumFirstTicket
        End Get
        Set(ByVal value As Integer)
            mvarNumFirstTicket = value
        End Set
    End Property

    Public Property StartValidityDate() As GBDate
        Get
            StartValidityDate = mvarStartValidityDate
        End Get
        Set(ByVal value As GBDate)
            mvarStartValidityDate = value
        End Set
    End Property

    Public Property EndValidityDate() As GBDate
        Get
            EndValidityDate = mvarEndValidityDate
        End Get
        Set(ByVal value As GBDate)
            mvarEndValidityDate = value
        End Set
    End Property

    Public Property Amount() As GBDouble
        Get
            Amount = mvarAmount
        End Get
        Set(ByVal value As GBDouble)
            mvarAmount = value
        End Set
    End Property

    Public Property RateTax() As GBDouble
        Get
            RateTax = mvarRateTax
        End Get
        Set(ByVal value As GBDouble)
            mvarRateTax = value
        End Set
    End Property

    Public Property TicketCompanyCode() As GBString
        Get
            TicketCompanyCode = mvarTicketCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarTicketCompanyCode = value
        End Set
    End Property

    Public Property TicketCode() As GBString
        Get
            TicketCode = mvarTicketCode
        End Get
        Set(ByVal value As GBString)
            mvarTicketCode = value
        End Set
    End Property

    Public Property TicketMinUnit() As Short
        Get
            TicketMinUnit = mvarTicketMinUnit
        End Get
        Set(ByVal value As Short)
            mvarTicketMinUnit = value
        End Set
    End Property

    Public Property TicketUsage() As Short
        Get
            TicketUsage = mvarTicketUsage
        End Get
        Set(ByVal value As Short)
            mvarTicketUsage = value
        End Set
    End Property

    Public Property TicketLabel() As GBString
        Get
            TicketLabel = mvarTicketLabel
        End Get
        Set(ByVal value As GBString)
            mvarTicketLabel = value
        End Set
    End Property

    Public Property TicketQuantity() As Short
        Get
            TicketQuantity = mvarTicketQuantity
        End Get
        Set(ByVal value As Short)
            mvarTicketQuantity = value
        End Set
    End Property

    Public Property MainCurrencyCode() As GBString
        Get
            MainCurrencyCode = mvarMainCurrencyCode
        End Get
        Set(ByVal value As GBString)
            mvarMainCurrencyCode = value
        End Set
    End Property

    Public Property TicketPrice() As GBDouble
        Get
            TicketPrice = mvarTicketPrice
        End Get
        Set(ByVal value As GBDouble)
            mvarTicketPrice = value
        End Set
    End Property

    Public Property NumControlTicket() As Integer
        Get
            NumControlTicket = mvarNumControlTicket
        End Get
        Set(ByVal value As Integer)
            mvarNumControlTicket = value
        End Set
    End Property

    Public Property PriceGroupCompanyCode() As GBString
        Get
            PriceGroupCompanyCode = mvarPriceGroupCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarPriceGroupCompanyCode = value
        End Set
    End Property

    Public Property PriceGroupCode() As GBString
        Get
            PriceGroupCode = mvarPriceGroupCode
        End Get
        Set(ByVal value As GBString)
            mvarPriceGroupCode = value
        End Set
    End Property

    Public Property ContractCustomerCompanyCode() As GBString
        Get
            ContractCustomerCompanyCode = mvarContractCustomerCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarContractCustomerCompanyCode = value
        End Set
    End Property

    Public Property ContractCustomerCode() As GBString
        Get
            ContractCustomerCode = mvarContractCustomerCode
        End Get
        Set(ByVal value As GBString)
            mvarContractCustomerCode = value
        End Set
    End Property

    Public Property Voucher() As GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal value As GBString)
            mvarVoucher = value
        End Set
    End Property

    Public Property ClientCompanyCode() As GBString
        Get
            ClientCompanyCode = mvarClientCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarClientCompanyCode = value
        End Set
    End Property

    Public Property ClientCode() As GBString
        Get
            ClientCode = mvarClientCode
        End Get
        Set(ByVal value As GBString)
            mvarClientCode = value
        End Set
    End Property

    Public Property MSaleOperation_CompanyCode() As GBString
        Get
            MSaleOperation_CompanyCode = mvarMSaleOperation_CompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarMSaleOperation_CompanyCode = value
        End Set
    End Property

    Public Property MSaleOperation_CashStateRef() As GBString
        Get
            MSaleOperation_CashStateRef = mvarMSaleOperation_CashStateRef
        End Get
        Set(ByVal value As GBString)
            mvarMSaleOperation_CashStateRef = value
        End Set
    End Property

    Public Property MSaleOperation_InternalRef() As Double
        Get
            MSaleOperation_InternalRef = mvarMSaleOperation_InternalRef
        End Get
        Set(ByVal value As Double)
            mvarMSaleOperation_InternalRef = value
        End Set
    End Property

    Public Property TaxAmount() As GBDouble
        Get
            TaxAmount = mvarTaxAmount
        End Get
        Set(ByVal value As GBDouble)
            mvarTaxAmount = value
        End Set
    End Property

    Public Property OrderCompanyCode() As GBString
        Get
            OrderCompanyCode = mvarOrderCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarOrderCompanyCode = value
        End Set
    End Property

    Public Property OrderCode() As GBString
        Get
            OrderCode = mvarOrderCode
        End Get
        Set(ByVal value As GBString)
            mvarOrderCode = value
        End Set
    End Property

    Public Property Deposit() As GBBoolean
        Get
            Deposit = mvarDeposit
        End Get
        Set(ByVal value As GBBoolean)
            ' Copies only Value into the GBBoolean that New allocated, so the argument object is
            ' not kept and later changes to it do not reach this operation. The other setters
            ' instead replace the field with the argument itself.
            mvarDeposit.Value = value.Value
        End Set
    End Property

    '-----------------------------------------------_*_ LINK CLIENT SALE - MORE INFO _*_----------------

    'Find the first MoreInfo associated to a ClientSaleOperation with a matching product
    Public Function FindFirstLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef Info As GBString, ByRef Quantity As Short) As Boolean
        ' Passes Me and the four ByRef arguments straight to MSaleClient, which may write results
        ' back into them; the Boolean returned is MSaleClient's.
        FindFirstLinkClientSaleMoreInfo = MSaleClient.FindFirstLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
    End Function

    'Find the next MoreInfo associated to a SaleOperation with a matching product
    Public Function FindNextLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef Info As GBString, ByRef Quantity As Short) As Boolean
        ' Continues from FindFirstLinkClientSaleMoreInfo; this object keeps no position of its own
        ' between the two calls.
        FindNextLinkClientSaleMoreInfo = MSaleClient.FindNextLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info, Quantity)
    End Function

    'Link a SaleOperation to a MoreInfo
    Public Function LinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef InternalRef As Double, ByRef Info As GBString, ByRef Quantity As Short, ByRef NumOrder As Short, ByRef GCommit As Boolean) As Boolean
        ' Seeding the result with True makes the If below always run, so the result is exactly
        ' MSaleClient's. Inside this function the InternalRef parameter hides the InternalRef
        ' property, so the caller's argument is what gets passed, not this object's reference.
        LinkClientSaleMoreInfo = True
        If LinkClientSaleMoreInfo Then
            LinkClientSaleMoreInfo = MSaleClient.LinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, InternalRef, Info, Quantity, NumOrder, GCommit)
        End If
    End Function

    'UnLink a clientSaleOperation from a MoreInfo
    Public Function UnLinkClientSaleMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef GCommit As Boolean) As Boolean
        ' Same pattern: the True seed always lets MSaleClient.UnLinkClientSaleMoreInfo run with
        ' Me, the two MoreInfo codes and GCommit.
        UnLinkClientSaleMoreInfo = True
        If UnLinkClientSaleMoreInfo Then
            UnLinkClientSaleMoreInfo = MSaleClient.UnLinkClientSaleMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, GCommit)
        End If
    End Function

    'Delete all moreinfo linked to a clientSaleOperation
    Public Function DeleteAllLinkClientSaleMoreInfo(ByRef GCommit As Boolean) As Boolean
        ' The True seed always lets the call run; only Me and GCommit are passed, so no MoreInfo
        ' code narrows it at this level.
        DeleteAllLinkClientSaleMoreInfo = True
        If DeleteAllLinkClientSaleMoreInfo Then
            DeleteAllLinkClientSaleMoreInfo = MSaleClient.DeleteAllLinkClientSaleMoreInfo(Me, GCommit)
        End If
    End Function

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = True
        ' The True on the previous line is overwritten, so the result is ValidateAddNew's until
        ' validation passes. For example, an empty CompanyCode makes Mandatory record
        ' EMandatoryCompanyCode and return False, and AddNewClientSaleOperation is then never
        ' called.
        AddNew = ValidateAddNew()
        If AddNew Then AddNew = MSaleClient.AddNewClientSaleOperation(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = True
        ' ValidateDelete always returns True, so the result of Delete is always that of
        ' MSaleClient.DeleteClientSaleOperation.
        Delete = ValidateDelete()
        If Delete Then Delete = MSaleClient.DeleteClientSaleOperation(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = True
        ' Runs the same Mandatory checks as AddNew, and calls UpdateClientSaleOperation with Me
        ' and GCommit only when they pass.
        Update = ValidateUpdate()
        If Update Then Update = MSaleClient.UpdateClientSaleOperation(Me, GCommit)
    End Function


    '--------------------------------------------------------------------------------
    'Function Name: Mandatory
    'Functionnality: Sale object's champs control.
    'Object: GSaleOperation
    '--------------------------------------------------------------------------------
    Private Function Mandatory() As Boolean
        ' Tests the company code, the cash-state reference and the operation date, in that order.
        ' Each later test requires Mandatory to still be True, so at most one error is recorded:
        ' the first missing field. Example: with CompanyCode empty and OperationDate null, only
        ' EMandatoryCompanyCode reaches GGCI.Error.Init.
        Mandatory = True
        If mvarCompanyCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        ' VB's And does not short-circuit, but once Mandatory is False the whole condition is
        ' False, so no second error is raised.
        If Mandatory And (mvarCashState_InternalRef.Value = "") Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryCashStateInternalRef, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        ' Class_Initialize_Renamed leaves OperationDate null, so a new object fails here until a
        ' date is assigned.
        If Mandatory And mvarOperationDate.DateTimeIsNull() Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientSaleOperation, Error_Renamed.EMandatoryOperationDate, GBasic.GDeclaration.EErrorLevel.ELError, "GSaleOperation", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If
    End Function

    '--------------------------------------------------------------------------------
    'Function Name: ValidateDelete
    'Functionnality: Sale object's champs validation before delete.
    'Object: GSaleOperation
    '--------------------------------------------------------------------------------
    Private Function ValidateDelete() As Boolean
        ' No checks run before a delete; this function always returns True.
        ValidateDelete = True
    End Function

    '--------------------------------------------------------------------------------
    'Function Name: ValidateUpdate
    'Functionnality: Sale object's champs validation before update.
    'Object: GSaleOperation
    '--------------------------------------------------------------------------------
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = True
        ' The True seed is overwritten, so the result is exactly Mandatory's.
        ValidateUpdate = Mandatory()
    End Function

    '--------------------------------------------------------------------------------
    'Function Name: ValidateAddNew
    'Functionnality: Sale object's champs validation before add new.
    'Object: GSaleOperation
    '--------------------------------------------------------------------------------
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = True
        ValidateAddNew = Mandatory()
    End Function
    ''' <summary>
    ''' Resets every wrapper field except Voucher, OrderCompanyCode and OrderCode, which keep what
    ''' their constructors gave them. It calls members on the fields, so it must run after New has
    ''' allocated them.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCashState_InternalRef.Value = ""
        mvarInternalRef = 0
        ' All four dates start null rather than at the current time, so AccountingDate and the
        ' validity dates stay null unless a caller sets them.
        mvarAccountingDate.SetDateTimeNull()
        mvarOperationDate.SetDateTimeNull()
        mvarOperationType = 0
        mvarTransactionCode = 0
        mvarNumFirstTicket = 0
        mvarStartValidityDate.SetDateTimeNull()
        mvarEndValidityDate.SetDateTimeNull()
        mvarAmount.SetNull()
        mvarRateTax.SetNull()
        mvarTicketCompanyCode.Value = ""
        mvarTicketCode.Value = ""
        mvarTicketMinUnit = 0
        mvarTicketUsage = 0
        mvarTicketLabel.Value = ""
        mvarTicketQuantity = 0
        mvarMainCurrencyCode.Value = ""
        mvarTicketPrice.SetNull()
        mvarNumControlTicket = 0
        mvarPriceGroupCompanyCode.Value = ""
        mvarPriceGroupCode.Value = ""
        mvarContractCustomerCompanyCode.Value = ""
        mvarContractCustomerCode.Value = ""
        mvarClientCompanyCode.Value = ""
        mvarClientCode.Value = ""
        mvarMSaleOperation_CompanyCode.Value = ""
        mvarMSaleOperation_CashStateRef.Value = ""
        mvarMSaleOperation_InternalRef = 0
        mvarTaxAmount.SetNull()
        mvarDeposit.Value = False
    End Sub

    ''' <summary>
    ''' Allocates each of the 26 wrapper fields before calling Class_Initialize_Renamed. Reversing
    ''' that order would call .Value or SetNull on Nothing and throw a NullReferenceException.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBString
        mvarCashState_InternalRef = New GBString
        mvarAccountingDate = New GBDate
        mvarOperationDate = New GBDate
        mvarStartValidityDate = New GBDate
        mvarEndValidityDate = New GBDate
        mvarAmount = New GBDouble
        mvarRateTax = New GBDouble
        mvarTicketCompanyCode = New GBString
        mvarTicketCode = New GBString
        mvarTicketLabel = New GBString
        mvarMainCurrencyCode = New GBString
        mvarTicketPrice = New GBDouble
        mvarPriceGroupCompanyCode = New GBString
        mvarPriceGroupCode = New GBString
        mvarContractCustomerCompanyCode = New GBString
        mvarContractCustomerCode = New GBString
        mvarVoucher = New GBString
        mvarClientCompanyCode = New GBString
        mvarClientCode = New GBString
        mvarMSaleOperation_CompanyCode = New GBString
        mvarMSaleOperation_CashStateRef = New GBString
        mvarTaxAmount = New GBDouble
        mvarOrderCompanyCode = New GBString
        mvarOrderCode = New GBString
        mvarDeposit = New GBBoolean
        Class_Initialize_Renamed()
    End Sub

    ''' <summary>
    ''' These numbers are the error codes that Mandatory passes to GGCI.Error.Init under the
    ''' EGGCClientSaleOperation domain, so renumbering them changes the codes reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCashStateInternalRef = 1
        EMandatoryOperationDate = 2
        EMandatoryOperationType = 3
    End Enum

End Class
