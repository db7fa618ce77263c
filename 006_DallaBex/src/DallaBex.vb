Option Strict Off
Option Explicit On
''' <summary>
''' A payment order row. Finding, adding, updating, deleting and moving it between work tables are
''' all done by GGlobal.MPaymentOrder, which reads and fills this object's properties. This class
''' itself only sets defaults in New and copies codes in AddNewPMIOrder.
''' </summary>
Public Class GPaymentOrder
    '************* Code Start Here *************
    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    ''' <summary>
    ''' Every field except InternalStatus is created by its initializer, so a fresh object never
    ''' returns Nothing from a getter unless a caller has passed Nothing to a setter.
    ''' </summary>
    Private mvarCode As New GBasic.GBString 'local copy
    Private mvarClient_Code As New GBasic.GBString 'local copy
    Private mvarPaymentTypeCode As New GBasic.GBString 'local copy
    Private mvarPayment_CompanyCode As New GBasic.GBString 'local copy
    Private mvarMainCurrencyCode As New GBasic.GBString 'local copy
    Private mvarMainCurrency_CompanyCode As New GBasic.GBString 'local copy
    Private mvarAmount As New GBasic.GBDouble 'local copy
    Private mvarDifference As New GBasic.GBDouble
    Private mvarCurrencyCode As New GBasic.GBString 'local copy
    Private mvarCurrency_CompanyCode As New GBasic.GBString 'local copy
    Private mvarCurrencyAmount As New GBasic.GBDouble 'local copy
    Private mvarPaymentDate As New GBasic.GBDate 'local copy
    Private mvarEndValidityDate As New GBasic.GBDate
    Private mvarEncashDate As New GBasic.GBDate 'local copy
    Private mvarCancelDate As New GBasic.GBDate 'local copy
    Private mvarCancelReason_ListCode As New GBasic.GBString 'local copy
    Private mvarInsertDate As New GBasic.GBDate 'local copy
    Private mvarExternalRef As New GBasic.GBString 'local copy
    Private mvarComment As New GBasic.GBString ' local copy
    ''' <summary>
    ''' A plain Byte, not a GB wrapper: it holds 0 to 255 and starts at 0.
    ''' </summary>
    Private mvarInternalStatus As Byte
    Private mvarContractCustomer_Code As New GBasic.GBString 'local copy
    Private mvarContractCustomer_CompanyCode As New GBasic.GBString 'local copy

    '************* Object Properties Start Here *************

    Public Property CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.companycode(arg) = frmF17S1.text1
            mvarCompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.companycode(arg)
            CompanyCode = mvarCompanyCode
        End Get
    End Property

    ''' <summary>
    ''' Like every setter in this class, this stores the GBString object it is given, not its value.
    ''' The caller and this order share one object afterwards, so a later change to it shows in
    ''' both.
    ''' </summary>
    Public Property Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.code(arg) = frmF17S1.text1
            mvarCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.code(arg)
            Code = mvarCode
        End Get
    End Property

    Public Property Client_Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarClient_Code
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.client_code(arg) = frmF17S1.text1
            mvarClient_Code = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarClient_Code
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.client_code(arg)
            Client_Code = mvarClient_Code
        End Get
    End Property


    Public Property EncashDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarEncashDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.encashdate(arg) = frmF17S1.text1
            mvarEncashDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarEncashDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.encashdate(arg)
            EncashDate = mvarEncashDate
        End Get
    End Property


    Public Property InsertDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInsertDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.insertdate(arg) = frmF17S1.text1
            mvarInsertDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInsertDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.insertdate(arg)
            InsertDate = mvarInsertDate
        End Get
    End Property


    Public Property CancelDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCancelDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.canceldate(arg) = frmF17S1.text1
            mvarCancelDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCancelDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.canceldate(arg)
            CancelDate = mvarCancelDate
        End Get
    End Property


    Public Property EndValidityDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarEndValidityDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.endvaliditydate(arg) = frmF17S1.text1
            mvarEndValidityDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarEndValidityDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.endvaliditydate(arg)
            EndValidityDate = mvarEndValidityDate
        End Get
    End Property

    Public Property PaymentDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPaymentDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.paymentdate(arg) = frmF17S1.text1
            mvarPaymentDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPaymentDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.paymentdate(arg)
            PaymentDate = mvarPaymentDate
        End Get
    End Property


    Public Property CancelReason_ListCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCancelReason_ListCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.cancelreason_listcode(arg) = frmF17S1.text1
            mvarCancelReason_ListCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCancelReason_ListCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.cancelreason_listcode(arg)
            CancelReason_ListCode = mvarCancelReason_ListCode
        End Get
    End Property

    Public Property Amount() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarAmount
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.amount(arg) = frmF17S1.text1
            mvarAmount = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarAmount
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.amount(arg)
            Amount = mvarAmount
        End Get
    End Property


    Public Property Difference() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarDifference
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.difference(arg) = frmF17S1.text1
            mvarDifference = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarDifference
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.difference(arg)
            Difference = mvarDifference
        End Get
    End Property

    Public Property CurrencyAmount() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrencyAmount
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.currencyamount(arg) = frmF17S1.text1
            mvarCurrencyAmount = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrencyAmount
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.currencyamount(arg)
            CurrencyAmount = mvarCurrencyAmount
        End Get
    End Property


    Public Property ExternalRef() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarExternalRef
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.externalref(arg) = frmF17S1.text1
            mvarExternalRef = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarExternalRef
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.externalref(arg)
            ExternalRef = mvarExternalRef
        End Get
    End Property


    Public Property Comment() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarComment
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.comment(arg) = frmF17S1.text1
            mvarComment = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarComment
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.comment(arg)
            Comment = mvarComment
        End Get
    End Property

    Public Property MainCurrencyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarMainCurrencyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.maincurrencycode(arg) = frmF17S1.text1
            mvarMainCurrencyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarMainCurrencyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.maincurrencycode(arg)
            MainCurrencyCode = mvarMainCurrencyCode
        End Get
    End Property


    Public Property MainCurrency_CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarMainCurrency_CompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.maincurrency_companycode(arg) = frmF17S1.text1
            mvarMainCurrency_CompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarMainCurrency_CompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.maincurrency_companycode(arg)
            MainCurrency_CompanyCode = mvarMainCurrency_CompanyCode
        End Get
    End Property


    Public Property CurrencyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrencyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.currencycode(arg) = frmF17S1.text1
            mvarCurrencyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrencyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.currencycode(arg)
            CurrencyCode = mvarCurrencyCode
        End Get
    End Property


    Public Property Currency_CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrency_CompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.currency_companycode(arg) = frmF17S1.text1
            mvarCurrency_CompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCurrency_CompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.currency_companycode(arg)
            Currency_CompanyCode = mvarCurrency_CompanyCode
        End Get
    End Property


    Public Property PaymentTypeCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPaymentTypeCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.paymenttypecode(arg) = frmF17S1.text1
            mvarPaymentTypeCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPaymentTypeCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.paymenttypecode(arg)
            PaymentTypeCode = mvarPaymentTypeCode
        End Get
    End Property

    Public Property Payment_CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPayment_CompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.payment_companycode(arg) = frmF17S1.text1
            mvarPayment_CompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarPayment_CompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.payment_companycode(arg)
            Payment_CompanyCode = mvarPayment_CompanyCode
        End Get
    End Property


    Public Property InternalStatus() As Byte
        Set(ByVal Value As Byte)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInternalStatus
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.internalstatus(arg) = frmF17S1.text1
            mvarInternalStatus = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInternalStatus
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.internalstatus(arg)
            InternalStatus = mvarInternalStatus
        End Get
    End Property

    Public Property ContractCustomer_Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarContractCustomer_Code
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.contractcustomer_code(arg) = frmF17S1.text1
            mvarContractCustomer_Code = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarContractCustomer_Code
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.contractcustomer_code(arg)
            ContractCustomer_Code = mvarContractCustomer_Code
        End Get
    End Property


    Public Property ContractCustomer_CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarContractCustomer_CompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.contractcustomer_companycode(arg) = frmF17S1.text1
            mvarContractCustomer_CompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarContractCustomer_CompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.contractcustomer_companycode(arg)
            ContractCustomer_CompanyCode = mvarContractCustomer_CompanyCode
        End Get
    End Property

    ''' <summary>
    ''' A public field with no checks on assignment. New sets it to EPOWTCurrent.
    ''' </summary>
    Public WorkTable As GDeclaration.EPaymentOrderWorkTable

    ''' <summary>
    ''' Called from New after the field initializers have run, so every GB field already exists by
    ''' the time WorkTable is set.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        WorkTable = GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
    End Sub


    '''' <remarks> Class initializer</remarks>
    Public Sub New()
        ' MyBase.New runs first, then the field initializers, then the rest of this body. That
        ' order is what lets Class_Initialize_Renamed find every field created.
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '''' <remarks> Class terminator</remarks>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarClient_Code = Nothing
        mvarPaymentTypeCode = Nothing
        mvarMainCurrencyCode = Nothing
        mvarAmount = Nothing
        mvarDifference = Nothing
        mvarCurrencyCode = Nothing
        mvarCurrencyAmount = Nothing
        mvarPaymentDate = Nothing
        mvarEndValidityDate = Nothing
        mvarEncashDate = Nothing
        mvarCancelDate = Nothing
        mvarCancelReason_ListCode = Nothing
        mvarInsertDate = Nothing
        mvarExternalRef = Nothing
        mvarComment = Nothing
    End Sub


    ''' <summary>
    ''' Each argument in the call below is wrapped in parentheses, which makes VB pass a copy even
    ''' though the parameters are ByRef. The manager cannot reassign the caller's variables, though
    ''' it can still change the contents of the GBString objects passed in. The WorkTable parameter
    ''' hides the public WorkTable field inside this method, so the field is neither read nor set by
    ''' this method itself.
    ''' </summary>
    Public Function Find(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable, ByRef CompanyCode As GBasic.GBString, ByRef Code As GBasic.GBString) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '       Find a Payment on the basis of his code.
        '       If found, set class property values
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   WorkTable           input   Table of research
        '   CompanyCode         Input   Company code for find
        '   Code                Input   Payment code for find
        '=================================================================================
        '   RETURN VALUES: True if item is found
        Find = GGlobal.MPaymentOrder.FindPayment((WorkTable), (CompanyCode), (Code), Me)
    End Function

    ''' <summary>
    ''' As in Find, the parentheses keep the caller's variables from being reassigned, and the
    ''' WorkTable parameter hides the field of the same name.
    ''' </summary>
    Public Function FindFromRef(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable, ByRef CompanyCode As GBasic.GBString, ByRef Ref As GBasic.GBString) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '       Find a payment from external ref
        '
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   WorkTable           input   Table of research
        '   CompanyCode         Input   Company Code
        '   Ref                 Input   External Code for find
        '
        '=================================================================================
        '   RETURN VALUES: True if item is found
        FindFromRef = GGlobal.MPaymentOrder.FindPaymentFromRef((WorkTable), (CompanyCode), (Ref), Me)
    End Function


    ''' <summary>
    ''' GCommit is passed by reference straight through to the manager, so the caller's variable can
    ''' be changed by it.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        'This function add new PaymentOrder.
        '
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCommit             input   if GCommit =TRUE datas come pesrsited else
        '                               database is only changed.
        '=================================================================================
        '   RETURN VALUES: True if method is succesfully completed else False
        AddNew = GGlobal.MPaymentOrder.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        'This function allows to modify database table value
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCOmmit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if Update of method is succesfully completed
        Update = GGlobal.MPaymentOrder.Update(Me, GCommit)
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        'This function allows to delete a record database table value
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCOmmit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if Delete of method is succesfully completed
        Delete = GGlobal.MPaymentOrder.Delete(Me, GCommit)
    End Function

    ''' <summary>
    ''' NewWorkTable and GCommit go to the manager without parentheses, so they stay by reference.
    ''' Any change the manager makes to them reaches the caller's variables.
    ''' </summary>
    Public Function Transfer(ByRef NewWorkTable As GDeclaration.EPaymentOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        'This function allows to transfer record database table value
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCOmmit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if Transfer of method is succesfully completed
        Transfer = GGlobal.MPaymentOrder.Transfer(Me, NewWorkTable, GCommit)
    End Function
    Public Function GetTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String
        GetTableName = GGlobal.MPaymentOrder.GetTableName((WorkTable))
    End Function
    ''' <summary>
    ''' Overwrites the PMIOrder's Payment_Code and Companycode with this payment's values before it
    ''' is stored. Only the values are copied, so the two objects do not share a GBString
    ''' afterwards.
    ''' </summary>
    Public Function AddNewPMIOrder(ByRef PMIOrder As GPMIOrder, ByRef GCommit As Boolean) As Boolean
        'This method add a PMI order
        '
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   PMIOrder            Input
        '   GCommit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if method is succesfully completed
        PMIOrder.Payment_Code.Value = Me.Code.Value
        PMIOrder.Companycode.Value = Me.CompanyCode.Value
        ' This is the same MSMIOrder.AddNewPMI call that GPMIOrder.AddNew makes. The only
        ' difference is that the two codes above are taken from this payment first.
        AddNewPMIOrder = GGlobal.MSMIOrder.AddNewPMI(PMIOrder, GCommit)
    End Function
End Class


''' <summary>
''' An extra-information row linked to a payment order through Companycode and Payment_Code. It is
''' stored through the PMI methods of GGlobal.MSMIOrder, not through MPaymentOrder.
''' </summary>
Public Class GPMIOrder

    ''' <summary>
    ''' Unlike the fields in GPaymentOrder, these have no initializer; the constructor creates them.
    ''' </summary>
    Private mvarCompanyCode As GBasic.GBString
    Private mvarPayment_Code As GBasic.GBString
    ''' <summary>
    ''' A plain Double that starts at 0 until set.
    ''' </summary>
    Private mvarInternalRef As Double
    Private mvarMoreInfoCompanyCode As GBasic.GBString
    Private mvarMoreInfoCode As GBasic.GBString
    Private mvarInfo As GBasic.GBString
    ''' <summary>
    ''' A Short, so the order number is limited to -32768 to 32767.
    ''' </summary>
    Private mvarNumOrder As Short
    ''' <summary>
    ''' Uses the payment order work table enum, the same as GPaymentOrder. New sets it to
    ''' EPOWTCurrent.
    ''' </summary>
    Public WorkTable As GDeclaration.EPaymentOrderWorkTable

    Public Property Companycode() As GBasic.GBString
        Get
            Companycode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Payment_Code() As GBasic.GBString
        Get
            Payment_Code = mvarPayment_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPayment_Code = Value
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

    Public Property MoreInfoCompanyCode() As GBasic.GBString
        Get
            MoreInfoCompanyCode = mvarMoreInfoCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMoreInfoCompanyCode = Value
        End Set
    End Property

    Public Property MoreInfoCode() As GBasic.GBString
        Get
            MoreInfoCode = mvarMoreInfoCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMoreInfoCode = Value
        End Set
    End Property

    Public Property Info() As GBasic.GBString
        Get
            Info = mvarInfo
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfo = Value
        End Set
    End Property

    Public Property NumOrder() As Short
        Get
            NumOrder = mvarNumOrder
        End Get
        Set(ByVal Value As Short)
            mvarNumOrder = Value
        End Set
    End Property

    ''' <summary>
    ''' The string fields of this class are declared without New, so they stay Nothing until this
    ''' constructor creates them. AddNewPMIOrder writes to Payment_Code.Value and Companycode.Value
    ''' and relies on that.
    ''' </summary>
    Public Sub New()
        Me.Companycode = New GBasic.GBString
        Me.Payment_Code = New GBasic.GBString
        Me.MoreInfoCompanyCode = New GBasic.GBString
        Me.MoreInfoCode = New GBasic.GBString
        Me.Info = New GBasic.GBString
        WorkTable = GDeclaration.EPaymentOrderWorkTable.EPOWTCurrent
    End Sub

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean


        'This method add one record
        '
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCommit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if method is succesfully completed
        AddNew = GGlobal.MSMIOrder.AddNewPMI(Me, GCommit)
    End Function
    Public Function GetTableName(ByRef WorkTable As GDeclaration.EPaymentOrderWorkTable) As String
        GetTableName = GGlobal.MSMIOrder.GetPMITableName(WorkTable)
    End Function
End Class

''' <summary>
''' The ProgId is the name COM callers use to create this class. Changing the string breaks any
''' caller that creates it by that name.
''' </summary>
<System.Runtime.InteropServices.ProgId("GRefCriteria_NET.GRefCriteria")> Public Class GRefCriteria

    Public Property Code As GDeclaration.ERefCriteriaAdvanced
        Get
            Code = (mvarCode)
        End Get
        Set(value As GDeclaration.ERefCriteriaAdvanced)
            ' The enum value is narrowed into a Short field, which Option Strict Off allows
            ' without a cast. Only ERefCriteriaAdvanced values that fit in Short, -32768 to 32767,
            ' can be kept here.
            mvarCode = value
        End Set
    End Property
    Private mvarCode As Short

    Public Property DataType As GDeclaration.EDataType
        Get
            DataType = (mvarDataType)
        End Get
        Set(value As GDeclaration.EDataType)
            ' The enum value is narrowed into a Byte field, so only EDataType values from 0 to 255
            ' can be kept.
            mvarDataType = value
        End Set
    End Property
    Private mvarDataType As Byte
    Public Property ComparisonFlag As Short
        Get
            ComparisonFlag = mvarComparisonFlag
        End Get
        Set(value As Short)
            mvarComparisonFlag = value
        End Set
    End Property
    Private mvarComparisonFlag As Short
    Public Property CriteriaType As GDeclaration.ERefCriteriaType
        Get
            CriteriaType = mvarCriteriaType
        End Get
        Set(value As GDeclaration.ERefCriteriaType)
            mvarCriteriaType = value
        End Set
    End Property
    Private mvarCriteriaType As GDeclaration.ERefCriteriaType


    ''' <summary>
    ''' Code is passed in parentheses, so the manager gets a copy, and any result comes back through
    ''' the properties of this object. Inside this method the parameter hides the Code property.
    ''' </summary>
    Public Function Find(ByRef Code As GDeclaration.ERefCriteriaAdvanced) As Boolean
        Find = GGlobal.MRefCriteria.Find((Code), Me)
    End Function
End Class
''' <summary>
''' An extra-information row linked to a call-forward order through Order_Code and
''' SOOrder_InternalRef. Its WorkTable uses EOrderWorkTable, the same enum as GSOOrder.
''' </summary>
Public Class GSMIOrder
    Public WorkTable As GDeclaration.EOrderWorkTable

    Private mvarCompanyCode As GBasic.GBString
    Private mvarSOOrder_InternalRef As Double
    Private mvarInternalRef As Double
    Private mvarOrder_Code As GBasic.GBString
    Private mvarMoreInfoCompanyCode As GBasic.GBString
    Private mvarMoreInfoCode As GBasic.GBString
    Private mvarInfo As GBasic.GBString
    Private mvarNumOrder As Short

    ''' <summary>
    ''' The string fields are declared without New and are created here. Clone and
    ''' GSOOrder.AddNewSMIOrder write to their Value and need them to exist.
    ''' </summary>
    Public Sub New()
        Me.Companycode = New GBasic.GBString
        Me.Order_Code = New GBasic.GBString
        Me.MoreInfoCompanyCode = New GBasic.GBString
        Me.MoreInfoCode = New GBasic.GBString
        Me.Info = New GBasic.GBString
        WorkTable = GDeclaration.EOrderWorkTable.EOWTCurrent
    End Sub

    ''' <summary>
    ''' Private fields of the other instance can be reached here because both objects are GSMIOrder.
    ''' </summary>
    Public Function Clone() As GSMIOrder
        'This method clone the object
        '=================================================================================
        '   RETURN VALUES: the new GSMIOrder
        Dim NewGSMIOrder As New GSMIOrder
        ' Reading Value from this object's fields throws a NullReferenceException if a setter has
        ' put Nothing into one of them.
        With NewGSMIOrder
            ' Only the Value of each string is copied, into the GBString objects the new instance
            ' made in its constructor. The clone and this object therefore never share a GBString,
            ' and a later change to one does not show in the other.
            .mvarCompanyCode.Value = Me.mvarCompanyCode.Value
            .mvarSOOrder_InternalRef = Me.mvarSOOrder_InternalRef
            .mvarInternalRef = Me.mvarInternalRef
            .mvarOrder_Code.Value = Me.mvarOrder_Code.Value
            .mvarMoreInfoCompanyCode.Value = Me.mvarMoreInfoCompanyCode.Value
            .mvarMoreInfoCode.Value = Me.mvarMoreInfoCode.Value
            .mvarInfo.Value = Me.mvarInfo.Value
            .mvarNumOrder = Me.mvarNumOrder
            ' WorkTable is copied as well, so the clone points at the same table as its source and
            ' not at the constructor's EOWTCurrent.
            .WorkTable = Me.WorkTable
        End With
        Clone = NewGSMIOrder
    End Function

    Public Property Companycode() As GBasic.GBString
        Get
            Companycode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    ''' <summary>
    ''' Holds the InternalRef of the linked call-forward order. GSOOrder.AddNewSMIOrder fills it
    ''' from that order.
    ''' </summary>
    Public Property SOOrder_InternalRef() As Double
        Get
            SOOrder_InternalRef = mvarSOOrder_InternalRef
        End Get
        Set(ByVal Value As Double)
            mvarSOOrder_InternalRef = Value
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

    Public Property MoreInfoCompanyCode() As GBasic.GBString
        Get
            MoreInfoCompanyCode = mvarMoreInfoCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMoreInfoCompanyCode = Value
        End Set
    End Property

    Public Property MoreInfoCode() As GBasic.GBString
        Get
            MoreInfoCode = mvarMoreInfoCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMoreInfoCode = Value
        End Set
    End Property

    Public Property Info() As GBasic.GBString
        Get
            Info = mvarInfo
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarInfo = Value
        End Set
    End Property

    Public Property NumOrder() As Short
        Get
            NumOrder = mvarNumOrder
        End Get
        Set(ByVal Value As Short)
            mvarNumOrder = Value
        End Set
    End Property

    Public Property Order_Code() As GBasic.GBString
        Get
            Order_Code = mvarOrder_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarOrder_Code = Value
        End Set
    End Property


    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        'This method add one record
        '
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCommit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if method is succesfully completed
        AddNew = GGlobal.MSMIOrder.AddNew(Me, GCommit)
    End Function
    ''' <summary>
    ''' Fills this object with the first SMI row of SOrder. SOrder is passed in parentheses, so the
    ''' caller's variable cannot be replaced. GSOOrder.FindFirstSMIOrder makes the same manager call
    ''' with the same argument order.
    ''' </summary>
    Public Function FindFirstFromSOOrder(ByRef SOrder As GSOOrder) As Boolean
        FindFirstFromSOOrder = GGlobal.MSMIOrder.FindFirstSMIOrderFromSOOrder((SOrder), Me)
    End Function
    ''' <summary>
    ''' Only this object reaches the manager, so the search can continue only from what an earlier
    ''' FindFirstFromSOOrder call left. Call that first.
    ''' </summary>
    Public Function FindNextFromSOOrder() As Boolean
        FindNextFromSOOrder = GGlobal.MSMIOrder.FindNextSMIOrderFromSOOrder(Me)
    End Function
    Public Function GetTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String
        GetTableName = GGlobal.MSMIOrder.GetTableName(WorkTable)
    End Function

End Class
''' <summary>
''' A call-forward ticket order. Its properties are declared before their fields, and every GB field
''' is created by its initializer, so only the numeric fields start as plain 0. Rows of this order
''' are stored through GGlobal.MSOOrder, and their extra-information rows through GGlobal.MSMIOrder.
''' </summary>
Public Class GSOOrder
    Public Property CompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCompanyCode
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.companycode(arg) = frmF17S1.text1
            mvarCompanyCode = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarCompanyCode
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.companycode(arg)
            CompanyCode = mvarCompanyCode
        End Get
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInsertDate
            '=================================================================================
            'used when assigning a value to the property, on the left side of an assignment.
            'Syntax: Set Let objectref.insertdate(arg) = frmF17S1.text1
            mvarInsertDate = Value
        End Set
        Get
            '=================================================================================
            '   DESCRIPTION:
            'this property allows you to set/get the value of the variable mvarInsertDate
            '=================================================================================
            'used when retrieving value of a property, on the right side of an assignment.
            'Syntax: frmF17S1.text1 = objectref.insertdate(arg)
            InsertDate = mvarInsertDate
        End Get
    End Property

    Public Property TicketCompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarTicketCompanyCode = Value
        End Set
        Get
            TicketCompanyCode = mvarTicketCompanyCode
        End Get
    End Property

    Public Property TicketCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarTicketCode = Value
        End Set
        Get
            TicketCode = mvarTicketCode
        End Get
    End Property

    Public Property InternalRef() As Double
        Set(ByVal Value As Double)
            mvarInternalRef = Value
        End Set
        Get
            InternalRef = mvarInternalRef
        End Get
    End Property

    Public Property CashDeskModelCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskModelCode = Value
        End Set
        Get
            CashDeskModelCode = mvarCashDeskModelCode
        End Get
    End Property

    Public Property CashDeskCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarCashDeskCode = Value
        End Set
        Get
            CashDeskCode = mvarCashDeskCode
        End Get
    End Property

    Public Property UserCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarUserCode = Value
        End Set
        Get
            UserCode = mvarUserCode
        End Get
    End Property

    Public Property SCashState_InternalRef() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarSCashState_InternalRef = Value
        End Set
        Get
            SCashState_InternalRef = mvarSCashState_InternalRef
        End Get
    End Property

    Public Property TicketMinUnit() As Short
        Set(ByVal Value As Short)
            mvarTicketMinUnit = Value
        End Set
        Get
            TicketMinUnit = mvarTicketMinUnit
        End Get
    End Property

    Public Property TicketUsage() As Short
        Set(ByVal Value As Short)
            mvarTicketUsage = Value
        End Set
        Get
            TicketUsage = mvarTicketUsage
        End Get
    End Property

    Public Property TicketLabel() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarTicketLabel = Value
        End Set
        Get
            TicketLabel = mvarTicketLabel
        End Get
    End Property

    ''' <summary>
    ''' A Short, so the quantity is limited to -32768 to 32767.
    ''' </summary>
    Public Property Quantity() As Short
        Set(ByVal Value As Short)
            mvarQuantity = Value
        End Set
        Get
            Quantity = mvarQuantity
        End Get
    End Property

    Public Property MainCurrencyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarMainCurrencyCode = Value
        End Set
        Get
            MainCurrencyCode = mvarMainCurrencyCode
        End Get
    End Property

    Public Property TicketPrice() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarTicketPrice = Value
        End Set
        Get
            TicketPrice = mvarTicketPrice
        End Get
    End Property

    Public Property Amount() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarAmount = Value
        End Set
        Get
            Amount = mvarAmount
        End Get
    End Property

    Public Property TaxRate() As GBasic.GBDouble
        Set(ByVal Value As GBasic.GBDouble)
            mvarTaxRate = Value
        End Set
        Get
            TaxRate = mvarTaxRate
        End Get
    End Property

    Public Property PriceGroupCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroupCode = Value
        End Set
        Get
            PriceGroupCode = mvarPriceGroupCode
        End Get
    End Property


    Public Property ClientCompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarClientCompanyCode = Value
        End Set
        Get
            ClientCompanyCode = mvarClientCompanyCode
        End Get
    End Property


    Public Property Client_Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvar_ClientCode = Value
        End Set
        Get
            Client_Code = mvar_ClientCode
        End Get
    End Property

    Public Property OrderCompanyCode() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarOrderCompanyCode = Value
        End Set
        Get
            OrderCompanyCode = mvarOrderCompanyCode
        End Get
    End Property

    Public Property Order_Code() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvar_OrderCode = Value
        End Set
        Get
            Order_Code = mvar_OrderCode
        End Get
    End Property

    Public Property StartValidityDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            mvarStartValidityDate = Value
        End Set
        Get
            StartValidityDate = mvarStartValidityDate
        End Get
    End Property
    Public Property EndValidityDate() As GBasic.GBDate
        Set(ByVal Value As GBasic.GBDate)
            mvarEndValidityDate = Value
        End Set
        Get
            EndValidityDate = mvarEndValidityDate
        End Get
    End Property
    ''' <summary>
    ''' Integer, unlike the Short counts around it, so ticket numbers can go past 32767.
    ''' </summary>
    Public Property NumFirstTicket() As Integer
        Set(ByVal Value As Integer)
            mvarNumFirstTicket = Value
        End Set
        Get
            NumFirstTicket = mvarNumFirstTicket
        End Get
    End Property
    Public Property NumControlTicket() As Integer
        Set(ByVal Value As Integer)
            mvarNumControlTicket = Value
        End Set
        Get
            NumControlTicket = mvarNumControlTicket
        End Get
    End Property
    Public Property LinkQuantity() As Short
        Set(ByVal Value As Short)
            mvarLinkQuantity = Value
        End Set
        Get
            LinkQuantity = mvarLinkQuantity
        End Get
    End Property
    Public Property NumberOfUnit() As Short
        Set(ByVal Value As Short)
            mvarNumberOfUnit = Value
        End Set
        Get
            NumberOfUnit = mvarNumberOfUnit
        End Get
    End Property

    Public Property RealNumberOfPrinted() As Short
        Set(ByVal Value As Short)
            mvarRealNumberOfPrinted = Value
        End Set
        Get
            RealNumberOfPrinted = mvarRealNumberOfPrinted
        End Get
    End Property

    Public Property MainInternalRef() As Double
        Set(ByVal Value As Double)
            mvarMainInternalRef = Value
        End Set
        Get
            MainInternalRef = mvarMainInternalRef
        End Get
    End Property

    Public Property ExternalRef() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
        Get
            ExternalRef = mvarExternalRef
        End Get
    End Property
    Public Property MainExternalRef() As GBasic.GBString
        Set(ByVal Value As GBasic.GBString)
            mvarMainExternalRef = Value
        End Set
        Get
            MainExternalRef = mvarMainExternalRef
        End Get
    End Property

    Public Property InsertNum() As Short
        Set(ByVal Value As Short)
            mvarInsertNum = Value
        End Set
        Get
            InsertNum = mvarInsertNum
        End Get
    End Property
    ''' <summary>
    ''' A GBBoolean wrapper, created by its initializer like the other GB fields.
    ''' </summary>
    Public Property Deposit() As GBasic.GBBoolean
        Set(ByVal Value As GBasic.GBBoolean)
            mvarDeposit = Value
        End Set
        Get
            Deposit = mvarDeposit
        End Get
    End Property
    Public WorkTable As GDeclaration.EOrderWorkTable

    '************* Object Properties End Here *************
    '************* Code Start Here *************
    'local variable(s) to hold property value(s)
    Private mvarCompanyCode As New GBasic.GBString 'local copy
    Private mvarOrderCompanyCode As New GBasic.GBString
    Private mvar_OrderCode As New GBasic.GBString
    Private mvarInternalRef As Double
    Private mvarSCashState_InternalRef As New GBasic.GBString
    Private mvarCashDeskCode As New GBasic.GBString
    Private mvarCashDeskModelCode As New GBasic.GBString
    Private mvarUserCode As New GBasic.GBString
    Private mvarInsertDate As New GBasic.GBDate 'local copy
    Private mvarTicketCompanyCode As New GBasic.GBString
    Private mvarTicketCode As New GBasic.GBString
    Private mvarTicketMinUnit As Short
    Private mvarTicketUsage As Short
    Private mvarTicketLabel As New GBasic.GBString 'local copy
    Private mvarQuantity As Short
    Private mvarMainCurrencyCode As New GBasic.GBString 'local copy
    Private mvarTicketPrice As New GBasic.GBDouble
    Private mvarAmount As New GBasic.GBDouble 'local copy
    Private mvarTaxRate As New GBasic.GBDouble 'local copy
    Private mvarPriceGroupCode As New GBasic.GBString
    Private mvarClientCompanyCode As New GBasic.GBString
    Private mvar_ClientCode As New GBasic.GBString
    Private mvarStartValidityDate As New GBasic.GBDate 'local copy
    Private mvarEndValidityDate As New GBasic.GBDate 'local copy
    Private mvarNumFirstTicket As Integer
    Private mvarNumControlTicket As Integer
    Private mvarLinkQuantity As Short
    Private mvarNumberOfUnit As Short
    Private mvarRealNumberOfPrinted As Short

    Private mvarMainInternalRef As Double
    Private mvarExternalRef As New GBasic.GBString
    Private mvarMainExternalRef As New GBasic.GBString
    Private mvarInsertNum As Short
    Private mvarDeposit As New GBasic.GBBoolean
    ''' <summary>
    ''' The work table comes last here, unlike GPaymentOrder.FindFromRef where it comes first. The
    ''' parentheses pass copies, so only this object is filled by the manager.
    ''' </summary>
    Public Function FindFromExternalRef(ByRef CompanyCode As GBasic.GBString, ByRef ExternalRef As GBasic.GBString, ByRef WorkTable As GDeclaration.EOrderWorkTable) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '       Find a Call-forward order on the basis of its external ref
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   CompanyCode         Input   Company code For research
        '   ExternalRef         Input   External ref For research
        '   WorkTable           Input   Table of research
        '=================================================================================
        '   RETURN VALUES: true if methods succeded is completed
        FindFromExternalRef = GGlobal.MSOOrder.FindFromExternalRef((CompanyCode), (ExternalRef), (WorkTable), Me)
    End Function

    ''' <summary>
    ''' Fills this object with the first call-forward order of Order. Order is passed in
    ''' parentheses, so the caller's variable cannot be replaced.
    ''' </summary>
    Public Function FindFirstFromOrder(ByRef Order As GOrder) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '       Find first Call-forward order from the basis of an order
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   Order               Input   Order
        '=================================================================================
        '   RETURN VALUES: true if methods succeded is completed
        FindFirstFromOrder = GGlobal.MSOOrder.FindFirstSOOrderFromOrder((Order), Me)
    End Function

    ''' <summary>
    ''' Only this object reaches the manager, so the search can continue only from what an earlier
    ''' FindFirstFromOrder call left. Call that first.
    ''' </summary>
    Public Function FindNextFromOrder() As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '       Find next Call-forward order from the basis of an order
        '=================================================================================
        '   RETURN VALUES: true if methods succeded is completed
        FindNextFromOrder = GGlobal.MSOOrder.FindNextSOOrderFromOrder(Me)
    End Function

    ''' <summary>
    ''' A new order starts with WorkTable on the current table and no tickets counted as printed.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        WorkTable = GDeclaration.EOrderWorkTable.EOWTCurrent
        mvarRealNumberOfPrinted = 0
    End Sub


    '''' <remarks> Class initializer</remarks>
    Public Sub New()
        ' MyBase.New and the field initializers run before Class_Initialize_Renamed, so the GB
        ' fields already exist when it runs.
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '   This method create new record adding new Call-forward order
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCommit             Input   if True data come stored or modified in database
        '=================================================================================
        '   RETURN VALUES: true if methods succeded is completed
        AddNew = GGlobal.MSOOrder.AddNew(Me, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        '   This method update a single record
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCommit             Input   if True data come database is modified
        '=================================================================================
        '   RETURN VALUES: true if methods succeded is completed
        Update = GGlobal.MSOOrder.Update(Me, GCommit)
    End Function

    ''' <summary>
    ''' NewWorkTable and GCommit are passed by reference straight through, so changes the manager
    ''' makes to them reach the caller.
    ''' </summary>
    Public Function Transfer(ByRef NewWorkTable As GDeclaration.EOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        '=================================================================================
        '   DESCRIPTION:
        'This function allows to transfer record database table value
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   GCOmmit             Input   if True datas come persisted in database
        '=================================================================================
        '   RETURN VALUES: True if Transfer of method is succesfully completed
        Transfer = GGlobal.MSOOrder.Transfer(Me, NewWorkTable, GCommit)
    End Function

    Public Function GetTableName(ByRef WorkTable As GDeclaration.EOrderWorkTable) As String
        GetTableName = GGlobal.MSOOrder.GetTableName(WorkTable)
    End Function
    ''' <summary>
    ''' This is the same manager call as GSMIOrder.FindFirstFromSOOrder, except that this order is
    ''' passed by reference here.
    ''' </summary>
    Public Function FindFirstSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindFirstSMIOrder = GGlobal.MSMIOrder.FindFirstSMIOrderFromSOOrder(Me, SMIOrder)
    End Function
    ''' <summary>
    ''' This order is not passed on, so the search continues only from the SMIOrder. Call
    ''' FindFirstSMIOrder with the same SMIOrder first.
    ''' </summary>
    Public Function FindNextSMIOrder(ByRef SMIOrder As GSMIOrder) As Boolean
        FindNextSMIOrder = GGlobal.MSMIOrder.FindNextSMIOrderFromSOOrder(SMIOrder)
    End Function
    ''' <summary>
    ''' The copy is made by MSOOrder.Clone into NewObject. NewObject is ByRef and passed without
    ''' parentheses, so the manager can fill the given object or set the caller's variable itself.
    ''' </summary>
    Public Sub Clone(ByRef NewObject As GSOOrder)
        'This method Clone a object
        '=================================================================================
        '   PARAMETERS:
        '   Name                Type    I/O Description
        '   NewObject           Output
        '=================================================================================
        '   RETURN VALUES: None
        GGlobal.MSOOrder.Clone(Me, NewObject)
    End Sub
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        'Order only
        Delete = GGlobal.MSOOrder.DeleteSOOrder(Me, GCommit)
    End Function
    ''' <summary>
    ''' Overwrites the SMIOrder's Order_Code, SOOrder_InternalRef and Companycode with this order's
    ''' values, whatever the caller put there. Only values are copied, so the SMIOrder keeps its own
    ''' GBString objects.
    ''' </summary>
    Public Function AddNewSMIOrder(ByRef SMIOrder As GSMIOrder, ByRef GCommit As Boolean) As Boolean
        'Order only
        SMIOrder.Order_Code.Value = Me.Order_Code.Value
        ' The link row takes this order's InternalRef, which stays 0 until it is set. Add or find
        ' this order before adding rows to it, or the row is linked to 0.
        SMIOrder.SOOrder_InternalRef = Me.InternalRef
        SMIOrder.Companycode.Value = Me.CompanyCode.Value
        ' This is the same MSMIOrder.AddNew call that GSMIOrder.AddNew makes. The only difference
        ' is that the three link fields above are filled first.
        AddNewSMIOrder = GGlobal.MSMIOrder.AddNew(SMIOrder, GCommit)
    End Function
End Class
''' <summary>
''' The ProgId is the name COM callers use to create this class. Changing the string breaks any
''' caller that creates it by that name.
''' </summary>
<System.Runtime.InteropServices.ProgId("GTypeCriteria_NET.GTypeCriteria")> Public Class GTypeCriteria

    Public Property Code As GDeclaration.ERefCriteriaType
        Get
            Code = mvarCode
        End Get
        Set(value As GDeclaration.ERefCriteriaType)
            ' The enum value is narrowed into a Short field. Only ERefCriteriaType values that fit
            ' in Short can be kept, and the getter widens the stored number back to the enum.
            mvarCode = value
        End Set
    End Property
    Private mvarCode As Short
    ''' <summary>
    ''' A Short, the same width as the field behind GRefCriteria.Code.
    ''' </summary>
    Public Property RefCriteriaCode As Short
        Get
            RefCriteriaCode = mvarRefCriteriaCode
        End Get
        Set(value As Short)
            mvarRefCriteriaCode = value
        End Set
    End Property
    Private mvarRefCriteriaCode As Short

End Class

''' <summary>
''' Each Friend field is created once, the first time anything in this module is used, and that
''' single instance is shared by all code in this assembly.
''' </summary>
Friend Module UpgradeSupport
    Friend GGCGlobal_definst As New GGCGlobal()
    Friend GBasicGBGlobal_definst As New GBasic.GBGlobal()
    Friend GDataGDGlobal_definst As New GData.GDGlobal()
    Friend GDeviceGDevGlobal_definst As New GDevice.GDevGlobal()
    Friend GGCardSystemGCSGlobal_definst As New GGCardSystem.GCSGlobal()
    Friend GSaleGSLGlobal_definst As New GSale.GSLGlobal()
    Friend GGQueryGGQGlobal_definst As New GGQuery.GGQGlobal()
End Module
