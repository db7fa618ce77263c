''' <summary>
''' The sales database: the DSN GSale, made an Access DSN to GPath\DB\GSale.MDB when missing;
''' through GBasic a missing database is created from GSale.sql.
''' </summary>
Partial Public Class GGSale
    Public Const DSNName As String = "GSale"
    Private mvarMDB As GBasic.GMDB
    Private Shared mvarManageOfflineMode As Boolean
    ''' <summary>The database that ConnectDB opens (a DSN); EmptyDBPath, the shared one, by default.</summary>
    Public DBPath As String = DSNName

    ''' <summary>The shared sales database, which holds no cash state.</summary>
    Public ReadOnly Property EmptyDBPath() As String
        Get
            Return DSNName
        End Get
    End Property

    Public ReadOnly Property IsConnected() As Boolean
        Get
            Return mvarMDB IsNot Nothing
        End Get
    End Property

    ''' <summary>In offline mode a query that loses the connection (error number 10) disconnects the database, so that the program reconnects (ConnectDB).</summary>
    Public Shared Sub SetManageOfflineMode(ByVal Value As Boolean)
        mvarManageOfflineMode = Value
    End Sub

    ''' <summary>Makes sure the DSN exists; GBasic must be initialised.</summary>
    Public Function Init() As Boolean
        Dim dsn As New GBasic.GDsn
        If dsn.Find(DSNName) Then Return True
        Dim gb As GBasic.GGBasic = GBasic.GBGlobal.GB
        dsn.InitAccess(DSNName, gb.ConcatDirectoryFile(gb.GPath, "DB\GSale.MDB"))
        Return dsn.AddNew(False)
    End Function

    Public Function ConnectDB() As Boolean
        If mvarMDB IsNot Nothing Then Return True
        Dim db As New GBasic.GMDB
        If Not db.Init(DBPath) Then Return False
        mvarMDB = db
        Return True
    End Function

    Public Sub DisconnectDB()
        If mvarMDB Is Nothing Then Return
        mvarMDB.Dispose()
        mvarMDB = Nothing
    End Sub

    ''' <summary>Runs a query with parameters @p0, @p1... on the sales database.</summary>
    Friend Function Query(ByVal Sql As String, ByRef Result As GBasic.GMDBResultSet, ByVal ParamArray Values() As Object) As Boolean
        Dim count As Integer
        If ConnectDB() AndAlso mvarMDB.ExecuteQueryWithParameters(Sql, Result, count, Values) Then Return True
        If mvarManageOfflineMode AndAlso GBasic.GBGlobal.GB.Error.ErrNumber = 10 Then DisconnectDB()
        Return False
    End Function

    ''' <summary>The sale operations of the tickets linked to a permission: those whose more info (e.g. UPID) holds Value.</summary>
    Public Function FindSOperationsLinkTicketFromMoreInfo(ByVal MoreInfo As GData.GMoreInfo, ByVal Value As GBasic.GBString, ByVal Operations As GCollectionGSOperation) As Boolean
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not Query("SELECT SOperation.CompanyCode, SOperation.TicketCode, SOperation.Usage FROM SOperation, SOperationMoreInfo WHERE SOperationMoreInfo.SOperation_InternalRef = SOperation.InternalRef AND SOperationMoreInfo.MoreInfo_CompanyCode = @p0 AND SOperationMoreInfo.MoreInfo_Code = @p1 AND SOperationMoreInfo.Value = @p2",
                     rs, MoreInfo.CompanyCode.Value, MoreInfo.Code.Value, Value.Value) Then Return False
        Do While Not rs.EOF
            Dim op As New GSOperation
            op.CompanyCode.SQLToVB(rs.rdoColumns("CompanyCode").Value)
            op.TicketCode.SQLToVB(rs.rdoColumns("TicketCode").Value)
            op.Usage = CShort(rs.rdoColumns("Usage").Value)
            Operations.Add(op)
            rs.MoveNext()
        Loop
        rs.Close()
        Return True
    End Function
End Class
