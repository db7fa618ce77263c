''' <summary>
''' An Access database opened by its file path, as DAO opened it; here the SQLite file at that
''' path. Results come back as a DAO.Recordset (stubs/DAO). Each query is traced through OnTrace.
''' </summary>
Public Class GMDBDAO
    Implements IDisposable

    Private _connection As Mono.Data.Sqlite.SqliteConnection
    Private _transaction As Common.DbTransaction
    Private _path As String = ""

    Public Function Init(ByVal DataBaseName As String) As Boolean
        Dispose()
        _path = DataBaseName
        Try
            _connection = GMDB.OpenAccessFile(DataBaseName, Nothing)
            Return True
        Catch ex As Exception
            GMDB.SetError(ex.Message, "GMDBDAO", "Init", DataBaseName, GMDB.ErrConnection)
            Return False
        End Try
    End Function

    Public ReadOnly Property BaseType() As GDeclaration.EDBDriverType
        Get
            Return GDsn.AccessType
        End Get
    End Property

    Public Function ExecuteQuery(ByVal Query As String) As Boolean
        Return Run("ExecuteQuery", Query, Sub(command) command.ExecuteNonQuery())
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As DAO.Recordset, ByRef Count As Integer) As Boolean
        Dim table As New DataTable
        Count = 0
        If Not Run("ExecuteQueryWithResult", Query, Sub(command) GMDB.FillTable(command, table)) Then Return False
        Result = New DAO.Recordset(table)
        Count = table.Rows.Count
        Return True
    End Function

    ''' <summary>
    ''' Widens Column of Table to the type Definition (e.g. "varchar(128) null"). SQLite keeps text of
    ''' any length in any text column, so an existing column needs no change.
    ''' </summary>
    Public Sub ExtendColumn(ByVal Table As String, ByVal Column As String, ByVal Definition As String)
        If Not HasColumn(Table, Column) Then GMDB.SetError("No column " & Column & " in " & Table, "GMDBDAO", "ExtendColumn", _path, GMDB.ErrQuery)
    End Sub

    ''' <summary>Adds Column to Table with the type Definition, unless it is there already. The last two arguments are Nothing at every call.</summary>
    Public Sub AddColumn(ByVal Table As String, ByVal Column As String, ByVal Definition As String, ByVal Option1 As Object, ByVal Option2 As Object)
        If HasColumn(Table, Column) Then Return
        ExecuteQuery("ALTER TABLE [" & Table & "] ADD COLUMN [" & Column & "] " & Definition)
    End Sub

    Public Sub BeginTransaction()
        Try
            If _transaction Is Nothing Then _transaction = _connection.BeginTransaction()
        Catch ex As Exception
            GMDB.SetError(ex.Message, "GMDBDAO", "BeginTransaction", _path, GMDB.ErrConnection)
        End Try
    End Sub

    Public Sub EndTransaction(ByVal Result As Boolean)
        If _transaction Is Nothing Then Return
        Try
            If Result Then _transaction.Commit() Else _transaction.Rollback()
        Catch ex As Exception
            GMDB.SetError(ex.Message, "GMDBDAO", "EndTransaction", _path, GMDB.ErrQuery)
        Finally
            _transaction.Dispose()
            _transaction = Nothing
        End Try
    End Sub

    ''' <summary>Called after each query with its time in milliseconds and its status; writes the GMDB trace.</summary>
    Public Overridable Sub OnTrace(ByVal level As GBasicCS.TraceLevel, ByVal BaseName As String, ByVal Method As String, ByVal executionTime As Double, ByVal status As String, ByVal query As String)
        GBasicCS.GTrace.GetTrace(GBasicCS.TraceSourceEnum.GMDB, True).Print(level, "[{0}] {1} {2} ms {3} {4}", BaseName, Method, executionTime, status, query)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If _transaction IsNot Nothing Then
            _transaction.Dispose()
            _transaction = Nothing
        End If
        If _connection IsNot Nothing Then
            _connection.Dispose()
            _connection = Nothing
        End If
    End Sub

    Private Function Run(ByVal method As String, ByVal query As String, ByVal action As Action(Of Common.DbCommand)) As Boolean
        Dim watch As Diagnostics.Stopwatch = Diagnostics.Stopwatch.StartNew()
        Try
            If _connection Is Nothing Then Throw New InvalidOperationException("The database is not open")
            Using command As Common.DbCommand = _connection.CreateCommand()
                command.CommandText = GMDB.AdaptQuery(query, True)
                command.Transaction = _transaction
                action(command)
            End Using
            OnTrace(GBasicCS.TraceLevel.Verbose, _path, method, watch.Elapsed.TotalMilliseconds, "OK", query)
            Return True
        Catch ex As Exception
            OnTrace(GBasicCS.TraceLevel.Error, _path, method, watch.Elapsed.TotalMilliseconds, ex.Message, query)
            GMDB.SetError(ex.Message, "GMDBDAO", method, query, If(_connection Is Nothing, GMDB.ErrConnection, GMDB.ErrQuery))
            Return False
        End Try
    End Function

    Private Function HasColumn(ByVal table As String, ByVal column As String) As Boolean
        Dim columns As New DataTable
        If Not Run("HasColumn", "SELECT * FROM [" & table & "] WHERE 1=0", Sub(command) GMDB.FillTable(command, columns)) Then Return False
        Return columns.Columns.Contains(column)
    End Function
End Class
