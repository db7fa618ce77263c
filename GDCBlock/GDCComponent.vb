''' <summary>
''' What the five contract components that GData's GGData.InitGDCComponents loads (GDCBlock,
''' GDCRide, GDCBedDay, GDCReservation, GDCComm) have in common. Each keeps its contracts in a
''' database of its own, reached through the DSN named like the component; a DSN that does not
''' exist yet is made an Access DSN to GPath\DB\&lt;name&gt;.MDB, as GGData.Init does for GData, and
''' the database is created from the schema &lt;name&gt;.sql that ships beside the component. A
''' component is allowed when the rights of the default company hold its service, the way GGData
''' gates its other features (GCompany.Allow).
''' </summary>
Public MustInherit Class GDCComponent
    Inherits GData.GAbstractGDCComponent

    Private ReadOnly _service As String
    Private ReadOnly _contractType As GData.GDeclaration.EContractCUType
    Friend MDB As GBasic.GMDB

    Protected Sub New(ByVal Name As String, ByVal Service As String, ByVal ContractType As GData.GDeclaration.EContractCUType)
        DSN = Name
        _service = Service
        _contractType = ContractType
    End Sub

    Public Overrides Function Init() As Boolean
        Dim source As New GBasic.GDsn
        If Not source.Find(DSN) Then
            source.InitAccess(DSN, GBasic.GBGlobal.GB.ConcatDirectoryFile(GBasic.GBGlobal.GB.GPath, "DB\" & DSN & ".MDB"))
            If Not source.AddNew(False) Then Return False
        End If
        Return ConnectDB()
    End Function

    Public Overrides Function ConnectDB() As Boolean
        DisconnectDB()
        MDB = New GBasic.GMDB
        If Not MDB.Init(DSN) Then Return False
        BaseType = MDB.BaseType
        Return True
    End Function

    Public Overrides Sub DisconnectDB()
        If MDB IsNot Nothing Then MDB.Dispose()
        MDB = Nothing
    End Sub

    Public Overrides Function GetContractType() As GData.GDeclaration.EContractCUType
        Return _contractType
    End Function

    Public Overrides Function GetContractTypeName() As String
        Return _contractType.ToString()
    End Function

    ''' <summary>No icon ships with the components.</summary>
    Public Overrides Function GetIcon() As System.Drawing.Icon
        Return Nothing
    End Function

    Public Overrides Function BeginTransaction() As Boolean
        Return MDB.BeginTransaction()
    End Function

    Public Overrides Function EndTransaction(ByVal result As Boolean) As Boolean
        Return MDB.EndTransaction(result)
    End Function

    Public Overrides Function ExecuteQueryWithResult(ByVal Query As String, ByRef result As GBasic.GMDBResultSet, ByRef Nbr As Integer) As Boolean
        Return MDB.ExecuteQueryWithResult(Query, result, Nbr)
    End Function

    Public Overrides Function ExecuteQuery(ByVal Query As String) As Boolean
        Return MDB.ExecuteQuery(Query)
    End Function

    Public Overrides Function FindAllContracts(ByVal CompanyCode As GData.GCompany, ByRef List As GData.GCollectionGAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        List = New GData.GCollectionGAbstractGContract
        If Not MDB.ExecuteQueryWithParameters("SELECT * FROM Contract WHERE CompanyCode = @p0 ORDER BY Code", rs, 0, CompanyCode.Code.Value) Then Return False
        Do While Not rs.EOF
            List.Add(ReadContract(rs))
            rs.MoveNext()
        Loop
        Return True
    End Function

    ''' <summary>False when the company has no contract of that code.</summary>
    Public Overrides Function FindContract(ByRef CompanyCode As GBasic.GBString, ByRef code As GBasic.GBString, ByRef contract As GData.GAbstractGContract) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        If Not MDB.ExecuteQueryWithParameters("SELECT * FROM Contract WHERE CompanyCode = @p0 AND Code = @p1", rs, count, CompanyCode.Value, code.Value) Then Return False
        If count <> 1 Then Return False
        contract = ReadContract(rs)
        Return True
    End Function

    Private Function ReadContract(ByVal rs As GBasic.GMDBResultSet) As GDCContract
        Dim contract As GDCContract = CreateContract()
        contract.Read(rs)
        Return contract
    End Function

    Public Overrides Function IsAllowed() As Boolean
        Dim gd As GData.GGData = New GData.GDGlobal().GD
        Dim company As New GData.GCompany
        Return gd.FindCompany(gd.CompanyCode, company) AndAlso company.Allow(_service)
    End Function

    Public Overrides Function IsAllowed(ByVal Cashier As GData.GCashier) As Boolean
        Return IsAllowed() AndAlso Cashier.Allow(_service)
    End Function

    Public Overrides Function IsUpdateAllowed(ByVal Cashier As GData.GCashier) As Boolean
        Return IsAllowed() AndAlso Cashier.Allow(_service & "Upd")
    End Function

    ''' <summary>No report layout ships with the components, so there is nothing to print.</summary>
    Public Overrides Sub PrintReport(ByRef Company As GData.GCompany, ByRef ContractCodes As GBasic.GCollectionGCodeAndCompany, ByRef ContractFilter As String, ByRef ReportSort As String)
    End Sub

    Public Overrides Function MakeItemList(ByVal IsSortedByCodeAndCompanyCode As Boolean, ByVal bDisplayCompanyCode As Boolean, ByVal query As String, ByVal CodeField As String, ByVal CompanyCodeField As String, ByVal LabelField As String) As GBasic.GItemList
        Return GBasic.GItemList.MakeListCodeAndCompany(MDB, IsSortedByCodeAndCompanyCode, bDisplayCompanyCode, query, CodeField, CompanyCodeField, LabelField)
    End Function
End Class
