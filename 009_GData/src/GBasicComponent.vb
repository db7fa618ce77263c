Imports GBasic

''' <summary>Purpose: This class is the abstract class to be use for any DC component implementation.
'''                   The proper DC component class should inherit the Gabstract class.
'''                   All new DC component must inherite GAbstractGDCComponent.
'''                   The propose Abstract classes are : 
'''                       - GAbstract&lt;Classname&gt;Manager for the manager class
'''                       - GAbstractGDCComponent for the DC component class
'''                       - GAbstractDC&lt;classname&gt; for all other class that must be replaced by the proper DC component
'''                         implemenetation. (GPayment, for instance, have a GPaymentManager to manage the  collection 
'''                         of paiment. This GPaymentManager will manage GAbstractGPayment class and not GPayment class.)
''' </summary>
Public MustInherit Class GAbstractGDCComponent
    ''' <summary>
    ''' DSN and BaseType are plain public fields that this base class never reads or checks, so each
    ''' implementation decides how they are used.
    ''' </summary>
    Public DSN As String
    'Database Type
    'A DC Component can be associated with only 1 database
    Public BaseType As GBasic.GDeclaration.EDBDriverType
    ''' <summary>
    ''' Implementations report setup success as a Boolean; this base class has no shared
    ''' initialization.
    ''' </summary>
    Public MustOverride Function Init() As Boolean
    ' This method is used to connect the component to a database. 
    ' A component may be associated to only one database type
    Public MustOverride Function ConnectDB() As Boolean

    ' This method is used to disconnect the component from the DB. 
    Public MustOverride Sub DisconnectDB()

    ' Each component can be associated to a contract type 
    'Return the component contract type
    Public MustOverride Function GetContractType() As GDeclaration.EContractCUType
    ''' <summary>
    ''' Returns the text form of the type given by GetContractType.
    ''' </summary>
    Public MustOverride Function GetContractTypeName() As String
    'This method return the componement icon
    Public MustOverride Function GetIcon() As System.Drawing.Icon
    'If the component uses transaction, use those 2 method :by example 
    '   bResult = BeginTransaction
    '       start of jet...
    '   EndTransaction (bresult)

    Public MustOverride Function BeginTransaction() As Boolean
    ''' <summary>
    ''' result is the outcome of the work done since BeginTransaction, so the implementation can
    ''' decide whether to keep or discard that work.
    ''' </summary>
    Public MustOverride Function EndTransaction(ByVal result As Boolean) As Boolean

    ' Execute a statement and obtain a result set 
    Public MustOverride Function ExecuteQueryWithResult(ByVal Query As String, ByRef result As GMDBResultSet, ByRef Nbr As Integer) As Boolean

    'To execute a query directly
    Public MustOverride Function ExecuteQuery(ByVal Query As String) As Boolean

    'to find all instanceof the contract type, we us a Collection of GAbstracGContrat 
    ' GAbstractGContrat must be implemented (from Gabstract) by the perfect DC component class
    Public MustOverride Function FindAllContracts(ByVal CompanyCode As GCompany, ByRef List As GData.GCollectionGAbstractGContract) As Boolean

    ' Find an contract from the base 
    ' For exemple a contract we serach a contractr.Gabstract abstract classGAbstractGContrat
    Public MustOverride Function FindContract(ByRef CompanyCode As GBasic.GBString, ByRef code As GBasic.GBString, ByRef contract As GAbstractGContract) As Boolean

    ' We create a contract
    ' For ex : we should 	Function CreateContract( contract As Gabstract..())  as GAbstractGContract
    '  Actually we mus have 	Function CreateContract( contract As GPaylaterContract())  as GAbstractGPaylaterContract
    Public MustOverride Function CreateContract() As GAbstractGContract

    ''' <summary>
    ''' There are two overloads, one judged for a given cashier and one without. IsUpdateAllowed
    ''' exists only in the per-cashier form.
    ''' </summary>
    Public MustOverride Function IsAllowed(ByVal Cashier As GCashier) As Boolean
    Public MustOverride Function IsAllowed() As Boolean
    Public MustOverride Function IsUpdateAllowed(ByVal Cashier As GCashier) As Boolean

    ' Print the report
    '  Npt - Changement Interface PrintReport
    Public MustOverride Sub PrintReport(ByRef Company As GCompany, ByRef ContractCodes As GCollectionGCodeAndCompany, ByRef ContractFilter As String, ByRef ReportSort As String)

    ' Get a LisBondOffice corresponding to the QueryString
    Public MustOverride Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String) As GItemList

End Class

''' <summary>Abstract class to be use to implement any GPaylaterContract classes for a DC component.</summary>
Public MustInherit Class GAbstractGPaylaterContract
    ''' <summary>
    ''' These fields are protected so derived contract classes can fill them directly. The
    ''' properties below replace the whole object rather than copying Value.
    ''' </summary>
    Protected mvarCompanyCode As New GBasic.GBString
    Protected mvarCode As New GBasic.GBString
    ' Contract label
    Protected mvarLabel As New GBasic.GBString
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' CLASS GPaylater
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    '/////////////////////////////////////////////////////////////////////////////////////////////////////////////////
    ' Date of the contract creation
    Protected mvarInsertDate As New GBasic.GBDate
    ' Date of the contract update
    Protected mvarUpdateDate As New GBasic.GBDate

    ''' <summary>
    ''' GCommit is ByRef: it comes in saying whether to commit and can come back changed with the
    ''' commit result, as the note below says.
    ''' </summary>
    Public MustOverride Function AddNew(ByRef GCommit As Boolean) As Boolean
    '  GCommit :[in]  per and than init a transaction
    '          :[out] is commit is Ok

    Public MustOverride Function Delete(ByRef GCommit As Boolean) As Boolean
    Public MustOverride Function Update(ByRef GCommit As Boolean) As Boolean

    ' Show the contract
    Public MustOverride Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GData.GCashier, ByRef CreateFrom As Boolean, ByVal Company As GData.GCompany) As System.Windows.Forms.Form
    ' Check if the contract is already open. If yes, it brings this contrat form to the front
    Public MustOverride Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form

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

    ' Get the price group data for the paylater contract associated to PriceGroup
    ' Amount group is equal to the sum of the number of unit for each paylater articles units which 
    ' belongs to the amount group AmountGroup and to the paylater contract STPaylaterContract
    Public MustOverride Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage

End Class
