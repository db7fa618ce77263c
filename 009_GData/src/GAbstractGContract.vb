''' <summary>
''' This is the base type for a DC component's contract classes; FindContract and CreateContract in
''' GAbstractGDCComponent work with it.
''' </summary>
Public MustInherit Class GAbstractGContract
    Protected mvarCompanyCode As New GBasic.GBString
    Protected mvarCode As New GBasic.GBString

    ' Contract label
    Protected mvarLabel As New GBasic.GBString
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' CLASS GContract
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' Date of the contract creation
    Protected mvarInsertDate As New GBasic.GBDate
    ' Date of the contract update
    Protected mvarUpdateDate As New GBasic.GBDate

    ''' <summary>
    ''' GCommit is ByRef in all three persistence methods, so an implementation can report the
    ''' commit outcome back through it.
    ''' </summary>
    Public MustOverride Function AddNew(ByRef GCommit As Boolean) As Boolean
    '  GCommit :[in]  per and than init a transaction
    '          :[out] is commit is Ok

    Public MustOverride Function Delete(ByRef GCommit As Boolean) As Boolean
    Public MustOverride Function Update(ByRef GCommit As Boolean) As Boolean


    ''' <summary>
    ''' This has the same role as IsOpen in GAbstractGPaylaterContract: it returns this contract's
    ''' form among the open MDI forms.
    ''' </summary>
    Public MustOverride Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form
    Public MustOverride Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GData.GCompany) As System.Windows.Forms.Form

    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property
    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property
    ''' <summary>
    ''' Setters replace the field object, so code still holding the old object keeps the old value.
    ''' </summary>
    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    ' Get the price groups (reservation and paylater) that have a link to the contract (that is to this instance of fontract)
    ' Notes that we also return the code and the company code of the price group instead of the real object PriceGroup in order
    ' to save acces to database and construction of object.
    Public MustOverride Function GetSalePriceGroupeList(ByRef SPGList As GBasic.GCollectionGCodeAndCompany) As Boolean
End Class
