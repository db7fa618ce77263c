' Holds one mile-history record: the client and company, the cashier, the cash desk and its model,
' the sale it came from, a label, a quantity, and whether the entry was automatic or manual. Each
' constructor fills the record from a different source. The sale constructor copies from a sale
' operation and its context. The manual constructor takes only a client, a cashier, a label and a
' quantity. Add then passes the record, with a commit flag and a database handle, to
' GGlobal.MClient.AddMileHisto, which does the actual storing.
Imports GBasic
Imports GData
Imports GSale
Imports GDeclaration



Public Class GMileHisto
    ''' <summary>
    ''' The string and date fields start as their own new instances. The constructors write into
    ''' their Value rather than replacing them, so a property read right after construction returns
    ''' an object, not Nothing.
    ''' </summary>
    Private mvarCompanyCode As New GBasic.GBString
    Private mvarClientCode As New GBasic.GBString
    ''' <summary>
    ''' Every constructor sets this from GBasicGBGlobal_definst.GB.InternalRef, so each new instance
    ''' gets its value from that shared source.
    ''' </summary>
    Private mvarInternalRef As Double
    Private mvarCashDeskRef As New GBasic.GBString
    Private mvarUserCompanyCode As New GBasic.GBString
    Private mvarUserCode As New GBasic.GBString
    Private mvarCashDeskCompanyCode As New GBasic.GBString
    Private mvarCashDeskCode As New GBasic.GBString
    Private mvarCashDeskModelCompanyCode As New GBasic.GBString
    Private mvarCashDeskModelCode As New GBasic.GBString
    Private mvarOperationDate As New GBasic.GBDate
    Private mvarTransactionCode As Integer
    Private mvarSaleRef As Double
    ''' <summary>
    ''' Starts as EMOTAuto, which the parameterless constructor keeps. The sale constructor sets
    ''' EMOTAuto explicitly, and the manual constructor switches it to EMOTManual.
    ''' </summary>
    Private mvarOperationType As GDeclaration.EMileOperationType = GDeclaration.EMileOperationType.EMOTAuto
    Private mvarLabel As New GBasic.GBString
    Private mvarQuantity As Integer
    Private mvarInsertDate As New GBasic.GBDate
    ''' <summary>
    ''' The card's CUN, stock and contract of the operation, as the sheet's gift sets them; the
    ''' MileHisto table keeps none of them.
    ''' </summary>
    Public Property Cun As New GBasic.GBString
    Public Property StockCode As New GBasic.GBString
    Public Property ContractCode As New GBasic.GBString

    Public Property CompanyCode() As GBasic.GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCompanyCode = value
        End Set
    End Property
    Public Property ClientCode() As GBasic.GBString
        Get
            Return mvarClientCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarClientCode = value
        End Set
    End Property
    Public Property InternalRef() As Double
        Get
            Return mvarInternalRef
        End Get
        Set(ByVal value As Double)
            mvarInternalRef = value
        End Set
    End Property
    Public Property CashDeskRef() As GBasic.GBString
        Get
            Return mvarCashDeskRef
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashDeskRef = value
        End Set
    End Property
    Public Property UserCompanyCode() As GBasic.GBString
        Get
            Return mvarUserCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarUserCompanyCode = value
        End Set
    End Property
    Public Property UserCode() As GBasic.GBString
        Get
            Return mvarUserCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarUserCode = value
        End Set
    End Property
    Public Property CashDeskCompanyCode() As GBasic.GBString
        Get
            Return mvarCashDeskCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashDeskCompanyCode = value
        End Set
    End Property
    Public Property CashDeskCode() As GBasic.GBString
        Get
            Return mvarCashDeskCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashDeskCode = value
        End Set
    End Property
    Public Property CashDeskModelCompanyCode() As GBasic.GBString
        Get
            Return mvarCashDeskModelCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashDeskModelCompanyCode = value
        End Set
    End Property
    Public Property CashDeskModelCode() As GBasic.GBString
        Get
            Return mvarCashDeskModelCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCashDeskModelCode = value
        End Set
    End Property
    ''' <summary>
    ''' OperationDate is the date of the sale itself. InsertDate is the moment this object was
    ''' built.
    ''' </summary>
    Public Property OperationDate() As GBasic.GBDate
        Get
            Return mvarOperationDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarOperationDate = value
        End Set
    End Property
    Public Property TransactionCode() As Integer
        Get
            Return mvarTransactionCode
        End Get
        Set(ByVal value As Integer)
            mvarTransactionCode = value
        End Set
    End Property
    Public Property SaleRef() As Double
        Get
            Return mvarSaleRef
        End Get
        Set(ByVal value As Double)
            mvarSaleRef = value
        End Set
    End Property
    Public Property OperationType() As GDeclaration.EMileOperationType
        Get
            Return mvarOperationType
        End Get
        Set(ByVal value As GDeclaration.EMileOperationType)
            mvarOperationType = value
        End Set
    End Property
    Public Property Label() As GBasic.GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarLabel = value
        End Set
    End Property
    Public Property Quantity() As Integer
        Get
            Return mvarQuantity
        End Get
        Set(ByVal value As Integer)
            mvarQuantity = value
        End Set
    End Property
    Public Property InsertDate() As GBasic.GBDate
        Get
            Return mvarInsertDate
        End Get
        Set(ByVal value As GBasic.GBDate)
            mvarInsertDate = value
        End Set
    End Property

    ''' <summary>
    ''' Sets only the internal reference and a zero quantity. Every other field stays an empty
    ''' instance, or zero, for the caller to fill through the properties.
    ''' </summary>
    Public Sub New()
        mvarInternalRef = GBasicGBGlobal_definst.GB.InternalRef
        mvarQuantity = 0
    End Sub
    ''' <summary>
    ''' Every argument is dereferenced, so none may be Nothing. CashDeskRef comes from the sale's
    ''' SCashState_InternalRef. SaleRef and TransactionCode tie the record to the sale, and the
    ''' label is the sale's ticket label.
    ''' </summary>
    Public Sub New(ByVal client As GClient, ByVal SaleOpe As GSale.GSOperation, ByVal User As GData.GCashier, ByVal CashDesk As GData.GCashDesk, ByVal CashDeskModel As GData.GCashDeskModel, ByVal Qty As Integer)
        mvarCashDeskCode.Value = CashDesk.Code.Value
        mvarCashDeskCompanyCode.Value = CashDesk.CompanyCode.Value
        mvarCashDeskModelCode.Value = CashDeskModel.Code.Value
        mvarCashDeskModelCompanyCode.Value = CashDeskModel.CompanyCode.Value
        mvarCashDeskRef.Value = SaleOpe.SCashState_InternalRef.Value
        mvarClientCode.Value = client.Code.Value
        mvarCompanyCode.Value = client.CompanyCode.Value
        ' Taken from the clock at construction, not from the sale. A record built some time after
        ' the sale therefore has an InsertDate later than its OperationDate.
        mvarInsertDate.Value = Now
        mvarInternalRef = GBasicGBGlobal_definst.GB.InternalRef
        mvarLabel.Value = SaleOpe.TicketLabel.Value
        mvarOperationDate.Value = SaleOpe.OperationDate.Value
        mvarOperationType = EMileOperationType.EMOTAuto
        mvarQuantity = Qty
        mvarSaleRef = SaleOpe.InternalRef
        mvarTransactionCode = SaleOpe.TransactionCode
        mvarUserCode.Value = User.Code.Value
        mvarUserCompanyCode.Value = User.CompanyCode.Value

    End Sub
    ''' <summary>
    ''' No sale or cash desk is involved. The cash desk, model, cash desk reference and operation
    ''' date stay empty, and SaleRef and TransactionCode stay zero.
    ''' </summary>
    Public Sub New(ByVal client As GClient, ByVal user As GData.GCashier, ByVal Label As String, ByVal Qty As Integer)
        mvarClientCode.Value = client.Code.Value
        mvarCompanyCode.Value = client.CompanyCode.Value
        mvarInternalRef = GBasicGBGlobal_definst.GB.InternalRef
        mvarUserCode.Value = user.Code.Value
        mvarUserCompanyCode.Value = user.CompanyCode.Value
        mvarLabel.Value = Label
        mvarQuantity = Qty
        mvarOperationType = EMileOperationType.EMOTManual
        mvarInsertDate.Value = Now


    End Sub


    ''' <summary>
    ''' Uses the global GGlobal.GGCI.MDB handle. Callers that work on another database must call the
    ''' two-argument overload instead.
    ''' </summary>
    Public Function Add(ByVal gcommit As Boolean) As Boolean
        Return Add(gcommit, GGlobal.GGCI.MDB)

    End Function
    ''' <summary>
    ''' The commit flag is passed unchanged to AddMileHisto. Whether and when the write is committed
    ''' is decided there.
    ''' </summary>
    Public Function Add(ByVal gcommit As Boolean, ByVal MyMDB As GBasic.GMDB) As Boolean
        If String.IsNullOrEmpty(mvarInternalRef) Then
            mvarInternalRef = GBasicGBGlobal_definst.GB.InternalRef
        End If

        ' Hands over this whole object, so every property set before the call is what gets stored.
        ' The result is whatever AddMileHisto reports.
        Return GGlobal.MClient.AddMileHisto(Me, gcommit, MyMDB)
    End Function

End Class
