''' <summary>
''' The DTA orders library: the database of the orders that the DTA contractor service takes from
''' the web ([Order], Partner, Contract; schema GDta.sql). Its DSN is named by GPath/ini/GDta.ini
''' ([Database] GDta); Init makes a missing DSN an Access DSN to GPath/DB/GDta.MDB. One connection
''' serves the whole program. GBasic must be initialised first.
''' </summary>
Public NotInheritable Class GGDta
    Private Shared _mdb As GMDB
    Private Shared _dsn As String = ""
    Private Shared _isConnected As Boolean
    Private Shared _manageOfflineMode As Boolean

    Private Sub New()
    End Sub

    Public Shared Function Init() As Boolean
        Dim gb As GGBasic = GBGlobal.GB
        Dim dsn As GDsn = GetDatabaseConfigurator().GetDSN("")
        If String.IsNullOrEmpty(_dsn) Then
            gb.ErrorInitMessage(GGBasic.MessageForInit(GGBasic.EInitMessages.EIMCannotInitFromIniFile) & " GDta.ini", "GGDta", "Init")
            Return False
        End If
        If dsn Is Nothing AndAlso Not GDsn.MakeDsnAccess(_dsn, gb.ConcatDirectoryFile(gb.GPath, "DB\GDta.MDB")).Save(False) Then Return False
        Return ConnectDB()
    End Function

    ''' <summary>The configuration side of the library: GetDSN.</summary>
    Public Shared Function GetDatabaseConfigurator() As GGDta
        Return New GGDta
    End Function

    ''' <summary>Reads the DSN's name from GDta.ini; the DSN, or Nothing when it is missing. One database serves every company.</summary>
    Public Function GetDSN(ByVal CompanyCode As String) As GDsn
        Dim gb As GGBasic = GBGlobal.GB
        Call New GConfig(gb.ConcatDirectoryFile(gb.GPath, "ini\GDta.ini")).ReadString("Database", "GDta", "", _dsn)
        Return GDsn.GetDSN(_dsn)
    End Function

    Public Shared Function ConnectDB() As Boolean
        If _mdb IsNot Nothing Then _mdb.Dispose()
        _mdb = New GMDB
        _isConnected = _mdb.Init(_dsn)
        Return _isConnected
    End Function

    Public Shared ReadOnly Property IsConnected() As Boolean
        Get
            Return _isConnected
        End Get
    End Property

    ''' <summary>In offline mode a call that loses the connection (error number 10) marks the library disconnected, so that the program reconnects (ConnectDB).</summary>
    Public Shared Sub SetManageOfflineMode(ByVal Value As Boolean)
        _manageOfflineMode = Value
    End Sub

    ''' <summary>The kind of the database, Access until it is connected.</summary>
    Public Shared ReadOnly Property BaseType() As GBasic.GDeclaration.EDBDriverType
        Get
            If _mdb Is Nothing Then Return GBasic.GDeclaration.EDBDriverType.EDDriverADOAccess
            Return _mdb.BaseType
        End Get
    End Property

    Public Shared Function BeginTransaction() As Boolean
        Return Checked(_mdb.BeginTransaction())
    End Function

    Public Shared Function EndTransaction(ByVal Result As Boolean) As Boolean
        Return Checked(_mdb.EndTransaction(Result))
    End Function

    Public Shared Function ExecuteQuery(ByVal Query As String) As Boolean
        Return Checked(_mdb.ExecuteQuery(Query))
    End Function

    Public Shared Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        Return Checked(_mdb.ExecuteQueryWithResultNoNbr(Query, Result))
    End Function

    ''' <summary>A query whose values are parameters @p0, @p1... (GPartner, GContract).</summary>
    Friend Shared Function ExecuteQueryWithParameters(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Count As Integer, ByVal ParamArray Values() As Object) As Boolean
        Return Checked(_mdb.ExecuteQueryWithParameters(Query, Result, Count, Values))
    End Function

    Private Shared Function Checked(ByVal Result As Boolean) As Boolean
        If Not Result AndAlso _manageOfflineMode AndAlso GBGlobal.GB.Error.ErrNumber = 10 Then _isConnected = False
        Return Result
    End Function
End Class
