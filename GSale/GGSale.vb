''' <summary>
''' The sales database: the DSN GSale, made an Access DSN to GPath\DB\GSale.MDB when missing;
''' through GBasic a missing database is created from GSale.sql.
''' </summary>
Partial Public Class GGSale
    Public Const DSNName As String = "GSale"
    Private mvarMDB As GBasic.GMDB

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
        If Not db.Init(DSNName) Then Return False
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
        Return ConnectDB() AndAlso mvarMDB.ExecuteQueryWithParameters(Sql, Result, count, Values)
    End Function
End Class
