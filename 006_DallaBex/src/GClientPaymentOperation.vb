' Holds one client payment operation: identifiers, accounting and operation dates, amounts in main
' and foreign currency, contract customer and client codes. Saving, deleting and MoreInfo link
' handling are sent to the MPaymentClient module. AddNew and Update run Mandatory first, which
' needs a company code, a cash-state reference and a non-null operation date, and logs the first
' missing one through GGCI.Error. Delete goes straight through because its validation always
' passes. A new object starts with null dates and amounts, so OperationDate must be set before
' AddNew or Update can succeed.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDeclaration
Imports GData
Imports GGlobal
Imports GSale
Imports GGQuery
Imports GDevice
Imports GGCardSystem

<System.Runtime.InteropServices.ProgId("GClientPaymentOperation_NET.GClientPaymentOperation")> Public Class GClientPaymentOperation

    ''' <summary>
    ''' Error numbers for GGCI.Error.Init, implicitly 0 to 3 in declaration order, so reordering
    ''' members changes the numbers that are reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCashStateInternalRef
        EMandatoryOperationDate
        EMandatoryOperationType

    End Enum
    Private mvarCompanyCode As New GBString 'local copy
    Private mvarCashState_InternalRef As New GBString 'local copy
    ''' <summary>
    ''' A plain Double starting at 0, with no null state, unlike the wrapped fields around it.
    ''' </summary>
    Private mvarInternalRef As Double 'local copy
    Private mvarAccountingDate As New GBDate 'local copy
    Private mvarTransactionCode As Integer 'local copy
    Private mvarOperationDate As New GBDate 'local copy
    ''' <summary>
    ''' Starts as EOPaiementClient.
    ''' </summary>
    Private mvarOperationType As GSale.GDeclaration.EOperation 'local copy
    Private mvarPaymentTypeCode As New GBString 'local copy
    Private mvarMainCurrencyCode As New GBString  'local copy
    Private mvarAmount As New GBDouble 'local copy
    Private mvarDifference As New GBDouble 'local copy
    Private mvarCurrencyCode As New GBString 'local copy
    Private mvarCurrencyAmount As New GBDouble 'local copy
    Private mvarContractCustomerCompanyCode As New GBString 'local copy
    Private mvarContractCustomerCode As New GBString 'local copy
    Private mvarVoucher As New GBString 'local copy
    Private mvarClientCompanyCode As New GBString
    Private mvarClientCode As New GBString
    ''' <summary>
    ''' Wrapper-typed getters return the stored instance, so setting .Value on the result changes
    ''' this operation. Setters replace the stored instance.
    ''' </summary>
    Public Property Companycode() As GBString
        Get
            Companycode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property CashState_InternalRef() As GBString
        Get
            CashState_InternalRef = mvarCashState_InternalRef
        End Get
        Set(ByVal Value As GBString)
            mvarCashState_InternalRef = Value
        End Set
    End Property

    Public Property InternalRef() As Double
        Get
            InternalRef = mvarInternalRef
        End Get
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
    End Property

    Public Property AccountingDate() As GBDate
        Get
            AccountingDate = mvarAccountingDate
        End Get
        Set(ByVal Value As GBDate)
            mvarAccountingDate = Value
        End Set
    End Property

    Public Property TransactionCode() As Integer
        Get
            TransactionCode = mvarTransactionCode
        End Get
        Set(ByVal Value As Integer)
            mvarTransactionCode = Value
        End Set
    End Property

    Public Property OperationDate() As GBDate
        Get
            OperationDate = mvarOperationDate
        End Get
        Set(ByVal Value As GBDate)
            mvarOperationDate = Value
        End Set
    End Property

    Public Property OperationType() As GSale.GDeclaration.EOperation
        Get
            OperationType = mvarOperationType
        End Get
        Set(ByVal Value As GSale.GDeclaration.EOperation)
            mvarOperationType = Value
        End Set
    End Property

    Public Property PaymentTypeCode() As GBString
        Get
            PaymentTypeCode = mvarPaymentTypeCode
        End Get
        Set(ByVal Value As GBString)
            mvarPaymentTypeCode = Value
        End Set
    End Property

    Public Property MainCurrencyCode() As GBString
        Get
            MainCurrencyCode = mvarMainCurrencyCode
        End Get
        Set(ByVal Value As GBString)
            mvarMainCurrencyCode = Value
        End Set
    End Property

    Public Property Amount() As GBDouble
        Get
            Amount = mvarAmount
        End Get
        Set(ByVal Value As GBDouble)
            mvarAmount = Value
        End Set
    End Property

    Public Property Difference() As GBDouble
        Get
            Difference = mvarDifference
        End Get
        Set(ByVal Value As GBDouble)
            mvarDifference = Value
        End Set
    End Property

    Public Property CurrencyCode() As GBString
        Get
            CurrencyCode = mvarCurrencyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCurrencyCode = Value
        End Set
    End Property

    Public Property CurrencyAmount() As GBDouble
        Get
            CurrencyAmount = mvarCurrencyAmount
        End Get
        Set(ByVal Value As GBDouble)
            mvarCurrencyAmount = Value
        End Set
    End Property
    Public Property ContractCustomerCompanyCode() As GBString
        Get
            ContractCustomerCompanyCode = mvarContractCustomerCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomerCompanyCode = Value
        End Set
    End Property
    Public Property ContractCustomerCode() As GBString
        Get
            ContractCustomerCode = mvarContractCustomerCode
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomerCode = Value
        End Set
    End Property
    Public Property Voucher() As GBString
        Get
            Voucher = mvarVoucher
        End Get
        Set(ByVal Value As GBString)
            mvarVoucher = Value
        End Set
    End Property

    Public Property ClientCompanyCode() As GBString
        Get
            ClientCompanyCode = mvarClientCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarClientCompanyCode = Value
        End Set
    End Property

    Public Property ClientCode() As GBString
        Get
            ClientCode = mvarClientCode
        End Get
        Set(ByVal Value As GBString)
            mvarClientCode = Value
        End Set
    End Property

    ''' <summary>
    ''' The InternalRef argument is separate from this object's InternalRef property and is passed
    ''' ByRef along with Me, so MPaymentClient may change the caller's variable.
    ''' </summary>
    Public Function LinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef InternalRef As Double, ByRef Info As GBString, ByRef GCommit As Boolean) As Boolean

        LinkClientPaymentMoreInfo = MPaymentClient.LinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, InternalRef, Info, GCommit)

    End Function

    Public Function UnLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef GCommit As Boolean) As Boolean

        UnLinkClientPaymentMoreInfo = MPaymentClient.UnLinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, GCommit)

    End Function

    ''' <summary>
    ''' Passes only this operation and GCommit; which links are removed is decided by MPaymentClient
    ''' from the object.
    ''' </summary>
    Public Function DeleteAllLinkClientPaymentMoreInfo(ByRef GCommit As Boolean) As Boolean

        DeleteAllLinkClientPaymentMoreInfo = MPaymentClient.DeleteAllLinkClientPaymentMoreInfo(Me, GCommit)

    End Function

    ''' <summary>
    ''' Passes this operation along with three ByRef outputs that MPaymentClient fills; the Boolean
    ''' result comes from MPaymentClient.
    ''' </summary>
    Public Function FindFirstLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef Info As GBString) As Boolean

        FindFirstLinkClientPaymentMoreInfo = MPaymentClient.FindFirstLinkClientPaymentMoreInfo(Me, MoreInfoCompanyCode, MoreInfoCode, Info)

    End Function

    ''' <summary>
    ''' Unlike FindFirst, this passes no reference to the operation, only the three ByRef outputs.
    ''' Which entries it continues through is therefore decided inside MPaymentClient, not by this
    ''' object.
    ''' </summary>
    Public Function FindNextLinkClientPaymentMoreInfo(ByRef MoreInfoCompanyCode As GBString, ByRef MoreInfoCode As GBString, ByRef Info As GBString) As Boolean

        FindNextLinkClientPaymentMoreInfo = MPaymentClient.FindNextLinkClientPaymentMoreInfo(MoreInfoCompanyCode, MoreInfoCode, Info)

    End Function

    ''' <summary>
    ''' The mandatory check runs first, and MPaymentClient.AddNewClientPaymentOperation is reached
    ''' only when it passes. GCommit is ByRef, so the callee can change the caller's flag.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateAddNew()
        If MyBoolean Then MyBoolean = MPaymentClient.AddNewClientPaymentOperation(Me, GCommit)

        AddNew = MyBoolean
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so Delete's result is exactly
    ''' MPaymentClient.DeleteClientPaymentOperation's.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateDelete()
        If MyBoolean Then MyBoolean = MPaymentClient.DeleteClientPaymentOperation(Me, GCommit)


        Delete = MyBoolean
    End Function

    ''' <summary>
    ''' The same check as AddNew. No date is stamped here, unlike the client class's Update.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateUpdate()
        If MyBoolean Then MyBoolean = MPaymentClient.UpdateClientPaymentOperation(Me, GCommit)

        Update = MyBoolean
    End Function

    ''' <summary>
    ''' MyBoolean starts True, so the first test needs no guard. The later tests are guarded, so
    ''' checking stops at the first failure. For example, a new object with only CompanyCode and
    ''' CashState_InternalRef set fails on OperationDate, because initialisation nulls it. Amounts
    ''' are not tested and may stay null.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        If mvarCompanyCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        If MyBoolean And mvarCashState_InternalRef.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryCashStateInternalRef, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        ' The date is tested through its null state, not an empty string, matching SetDateTimeNull
        ' in initialisation.
        If MyBoolean And mvarOperationDate.DateTimeIsNull() Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCClientPaymentOperation, Error_Renamed.EMandatoryOperationDate, GBasic.GDeclaration.EErrorLevel.ELError, "GPaymentOperation", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        Mandatory = MyBoolean

    End Function

    ''' <summary>
    ''' No conditions: the result is always True.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True
        ValidateDelete = MyBoolean
    End Function

    ''' <summary>
    ''' Update and AddNew share the same rule: only the mandatory fields.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True
        MyBoolean = Mandatory()
        ValidateUpdate = MyBoolean
    End Function

    Private Function ValidateAddNew() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = Mandatory()

        ValidateAddNew = MyBoolean
    End Function

    ''' <summary>
    ''' Starting state: empty codes, zero InternalRef and TransactionCode, null AccountingDate and
    ''' OperationDate, null Amount, Difference and CurrencyAmount, and operation type
    ''' EOPaiementClient.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCashState_InternalRef.Value = ""
        mvarInternalRef = 0
        mvarAccountingDate.SetDateTimeNull()

        mvarTransactionCode = 0
        mvarOperationType = GSale.GDeclaration.EOperation.EOPaiementClient
        mvarOperationDate.SetDateTimeNull()

        mvarPaymentTypeCode.Value = ""
        mvarMainCurrencyCode.Value = ""
        mvarAmount.SetNull()
        mvarDifference.SetNull()
        mvarCurrencyCode.Value = ""
        mvarCurrencyAmount.SetNull()

        mvarContractCustomerCompanyCode.Value = ""
        mvarContractCustomerCode.Value = ""
        mvarVoucher.Value = ""
        mvarClientCompanyCode.Value = ""
        mvarClientCode.Value = ""

    End Sub

    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Sets each object-typed field to Nothing, after which the matching getters return Nothing.
    ''' InternalRef, TransactionCode and OperationType are value types and keep their values.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCashState_InternalRef = Nothing
        mvarAccountingDate = Nothing
        mvarOperationDate = Nothing
        mvarPaymentTypeCode = Nothing
        mvarMainCurrencyCode = Nothing
        mvarAmount = Nothing
        mvarDifference = Nothing
        mvarCurrencyCode = Nothing
        mvarCurrencyAmount = Nothing
        mvarContractCustomerCompanyCode = Nothing
        mvarContractCustomerCode = Nothing
        mvarVoucher = Nothing
        mvarClientCompanyCode = Nothing
        mvarClientCode = Nothing
    End Sub

End Class
