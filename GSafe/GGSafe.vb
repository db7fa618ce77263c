''' <summary>
''' GSafe's database: profiles, services and the services each profile is allowed
''' (tables Profile, Service, ProfileService; schema GSafe.sql). It is the DSN GSafe, created when
''' missing as an Access DSN to GPath/DB/GSafe.MDB; through GBasic a missing database is created
''' from GSafe.sql.
''' </summary>
Public Class GGSafe
    ''' <summary>
    ''' DSNName names the data source that Init looks for or creates, and the one ConnectDB opens,
    ''' so both use the same database.
    ''' </summary>
    Public Const DSNName As String = "GSafe"
    ''' <summary>
    ''' Nothing until ConnectDB succeeds, and again after DisconnectDB; GSGlobal holds one GGSafe
    ''' for the process, so this connection is shared by every caller.
    ''' </summary>
    Private _mdb As GBasic.GMDB

    Friend ReadOnly Property MDB() As GBasic.GMDB
        Get
            Return _mdb
        End Get
    End Property

    ''' <summary>Makes sure the DSN exists; GBasic must be initialised.</summary>
    Public Function Init() As Boolean
        Dim dsn As New GBasic.GDsn
        ' A DSN that already exists is accepted as it is, whatever file it points to.
        If dsn.Find(DSNName) Then Return True
        Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
        dsn.InitAccess(DSNName, gb.ConcatDirectoryFile(gb.GPath, "DB\GSafe.MDB"))
        Return dsn.AddNew(False)
    End Function

    Public Function ConnectDB() As Boolean
        ' The connection is opened lazily and then reused, which lets every query method call
        ' ConnectDB first.
        If _mdb IsNot Nothing Then Return True
        Dim db As New GBasic.GMDB
        ' On failure _mdb stays Nothing, so the next call tries to connect again.
        If Not db.Init(DSNName) Then Return False
        _mdb = db
        Return True
    End Function

    Public Sub DisconnectDB()
        If _mdb Is Nothing Then Return
        _mdb.Dispose()
        _mdb = Nothing
    End Sub

    Public Function ExecuteQuery(ByVal Query As String) As Boolean
        ' AndAlso skips the query when the connection cannot be made, and the method then returns
        ' False.
        Return ConnectDB() AndAlso _mdb.ExecuteQuery(Query)
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GBasic.GMDBResultSet) As Boolean
        Return ConnectDB() AndAlso _mdb.ExecuteQueryWithResultNoNbr(Query, Result)
    End Function

    Public Function BeginTransaction() As Boolean
        Return ConnectDB() AndAlso _mdb.BeginTransaction()
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        ' EndTransaction does not connect; with no open connection there is no transaction to end,
        ' so it returns False.
        Return _mdb IsNot Nothing AndAlso _mdb.EndTransaction(Result)
    End Function

    ''' <summary>Reads the profile and the services it is allowed into Profile.</summary>
    Public Function FindProfile(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByRef Profile As GProfile) As Boolean
        If Not ConnectDB() Then Return False
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        If Not _mdb.ExecuteQueryWithParameters("SELECT CompanyCode, Code, Label, InsertDate, UpdateDate FROM Profile WHERE CompanyCode = @p0 AND Code = @p1", rs, count, CompanyCode, Code) Then Return False
        ' With no matching row, the error names the company and code, and Profile is left as it
        ' was.
        If count = 0 Then
            GBasic.GBGlobal.GB.Error.InitWithString("Profile not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGSafe", "FindProfile", CompanyCode.Value & " " & Code.Value)
            Return False
        End If
        ' A Profile passed in is reused and its fields are overwritten; only Nothing gets a new
        ' object.
        If Profile Is Nothing Then Profile = New GProfile
        Profile.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
        Profile.Code.SQLToVB(rs.rdoColumns("Code").Value)
        Profile.Label.SQLToVB(rs.rdoColumns("Label").Value)
        Profile.InsertDate.SQLToVB(rs.rdoColumns("InsertDate").Value)
        Profile.UpdateDate.SQLToVB(rs.rdoColumns("UpdateDate").Value)
        If Not _mdb.ExecuteQueryWithParameters("SELECT S.Code, S.Label, S.Flag FROM ProfileService P INNER JOIN Service S ON S.Code = P.Service_Code WHERE P.Profile_CompanyCode = @p0 AND P.Profile_Code = @p1", rs, count, CompanyCode, Code) Then Return False
        ' CServices is replaced rather than added to, so services from an earlier read do not
        ' remain. It is keyed by service code, which lets GProfile.Allow test it with Contains.
        Profile.CServices = New Collection
        While Not rs.EOF
            Dim service As GService = GService.FromResult(rs)
            Profile.CServices.Add(service, service.Code.Value)
            rs.MoveNext()
        End While
        Return True
    End Function

    Public Function FindService(ByVal Code As GBasic.GBString, ByRef Service As GService) As Boolean
        If Not ConnectDB() Then Return False
        Dim rs As GBasic.GMDBResultSet = Nothing
        Dim count As Integer
        If Not _mdb.ExecuteQueryWithParameters("SELECT Code, Label, Flag FROM Service WHERE Code = @p0", rs, count, Code) Then Return False
        If count = 0 Then
            GBasic.GBGlobal.GB.Error.InitWithString("Service not found", GBasic.GDeclaration.EErrorLevel.ELError, "GGSafe", "FindService", Code.Value)
            Return False
        End If
        ' Service receives a new object built from the first row; it is not filled in place.
        Service = GService.FromResult(rs)
        Return True
    End Function

    ''' <summary>Runs a statement with parameters, inside a transaction of its own when Commit is set.</summary>
    Friend Function Execute(ByVal Commit As Boolean, ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        If Not ConnectDB() Then Return False
        ' When Commit is False, the statement runs inside any transaction the caller opened.
        ' GProfile.AddAllAutorisations relies on this by passing False to LinkAutorisation between
        ' its own BeginTransaction and EndTransaction.
        If Commit Then _mdb.BeginTransaction()
        Dim ok As Boolean = _mdb.ExecuteQueryWithParameters(Query, Values)
        If Commit Then _mdb.EndTransaction(ok)
        Return ok
    End Function
End Class
