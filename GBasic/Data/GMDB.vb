''' <summary>
''' A connection to the database behind a DSN (see GDsn). An Access DSN opens the SQLite file at
''' its DBQ path; a SQL Server DSN opens its database on the MariaDB server that the setting
''' GBASIC_SQLSERVER names (see OpenServer), with the session in sql_mode MSSQL (a backslash in a string is a character, as SQL Server reads it).
''' Failures return False and leave their text in GBGlobal.GB.Error; number 10 means the
''' connection itself is lost.
''' </summary>
Public Class GMDB
    Implements IDisposable

    Friend Const ErrConnection As Integer = 10
    Friend Const ErrQuery As Integer = 1

    Private _connection As Common.DbConnection
    Private _transaction As Common.DbTransaction
    Private _transactionLevel As Integer
    Private _transactionFailed As Boolean
    Private _isSQLServer As Boolean
    Private _dsn As String = ""

    ''' <summary>
    ''' Opens the database of the DSN. Job and the two flags are accepted as callers pass them; the
    ''' connection is the same for every job.
    ''' </summary>
    Public Function Init(ByVal DSN As String, Optional ByVal Job As GDeclaration.EDBJob = Nothing, Optional ByVal Flag1 As Boolean = False, Optional ByVal Flag2 As Boolean = False) As Boolean
        CloseConnection()
        _dsn = DSN
        Dim source As GDsn = GDsn.GetDSN(DSN)
        If source Is Nothing Then
            SetError("DSN not found: " & DSN, "GMDB", "Init", DSN, ErrConnection)
            Return False
        End If
        Try
            _isSQLServer = source.Type = GDsn.SQLServerType
            If _isSQLServer Then
                _connection = OpenServerDatabase(source.SQLDatabase)
            Else
                _connection = OpenAccessFile(source.AccessDBQ, Nothing)
            End If
            Return True
        Catch ex As Exception
            SetError(ex.Message, "GMDB", "Init", DSN, ErrConnection)
            Return False
        End Try
    End Function

    ''' <summary>The kind of the DSN as the code knows it: Access or SQL Server.</summary>
    Public ReadOnly Property BaseType() As GDeclaration.EDBDriverType
        Get
            Return If(_isSQLServer, GDsn.SQLServerType, GDsn.AccessType)
        End Get
    End Property

    Public ReadOnly Property IsSQLServerUnicode() As Boolean
        Get
            Return _isSQLServer
        End Get
    End Property

    Public Function ExecuteQuery(ByVal Query As String) As Boolean
        Try
            Using command As Common.DbCommand = CreateCommand(Query)
                command.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ReportFailure(ex, "ExecuteQuery", Query)
            Return False
        End Try
    End Function

    Public Function ExecuteQueryWithResult(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Count As Integer) As Boolean
        Dim table As DataTable = Nothing
        Count = 0
        If Not Fill(Query, table, "ExecuteQueryWithResult") Then Return False
        Result = New GMDBResultSet(table)
        Count = table.Rows.Count
        Return True
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Result As GMDBResultSet) As Boolean
        Dim table As DataTable = Nothing
        If Not Fill(Query, table, "ExecuteQueryWithResultNoNbr") Then Return False
        Result = New GMDBResultSet(table)
        Return True
    End Function

    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Table As DataTable) As Boolean
        Return Fill(Query, Table, "ExecuteQueryWithResultNoNbr")
    End Function

    ''' <summary>The rows as a reader (read once, then Close).</summary>
    Public Function ExecuteQueryWithResultNoNbr(ByVal Query As String, ByRef Reader As IDataReader) As Boolean
        Dim table As DataTable = Nothing
        If Not Fill(Query, table, "ExecuteQueryWithResultNoNbr") Then Return False
        Reader = table.CreateDataReader()
        Return True
    End Function

    ''' <summary>
    ''' Runs a statement whose values are parameters @p0, @p1... in the order given. A GBString,
    ''' GBDate, GBBoolean, GBDouble or GBInteger gives its value (NULL where its VBtoSQL writes NULL).
    ''' </summary>
    Public Function ExecuteQueryWithParameters(ByVal Query As String, ByVal ParamArray Values() As Object) As Boolean
        Try
            Using command As Common.DbCommand = CreateCommand(Query, Values)
                command.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ReportFailure(ex, "ExecuteQueryWithParameters", Query)
            Return False
        End Try
    End Function

    ''' <summary>A query with parameters @p0, @p1... (see ExecuteQueryWithParameters); Count receives the number of rows.</summary>
    Public Function ExecuteQueryWithParameters(ByVal Query As String, ByRef Result As GMDBResultSet, ByRef Count As Integer, ByVal ParamArray Values() As Object) As Boolean
        Count = 0
        Try
            Dim table As New DataTable()
            Using command As Common.DbCommand = CreateCommand(Query, Values)
                FillTable(command, table)
            End Using
            Result = New GMDBResultSet(table)
            Count = table.Rows.Count
            Return True
        Catch ex As Exception
            ReportFailure(ex, "ExecuteQueryWithParameters", Query)
            Return False
        End Try
    End Function

    Private Function CreateCommand(ByVal query As String, ByVal values() As Object) As Common.DbCommand
        Dim command As Common.DbCommand = CreateCommand(query)
        For i As Integer = 0 To values.Length - 1
            AddParameter(command, "@p" & i, ParameterValue(values(i)))
        Next
        Return command
    End Function

    ''' <summary>The value a parameter carries for a GB value object, stored as its literal would be.</summary>
    Private Function ParameterValue(ByVal value As Object) As Object
        If TypeOf value Is GBString Then
            Dim text As String = DirectCast(value, GBString).Value
            Return If(String.IsNullOrEmpty(text), Nothing, text)
        ElseIf TypeOf value Is GBDate Then
            Dim d As GBDate = DirectCast(value, GBDate)
            If d.DateTimeIsNull() Then Return Nothing
            value = d.Value
        ElseIf TypeOf value Is GBBoolean Then
            Return DirectCast(value, GBBoolean).Value
        ElseIf TypeOf value Is GBDouble Then
            Dim n As GBDouble = DirectCast(value, GBDouble)
            Return If(n.DoubleIsNull(), Nothing, CObj(n.Value))
        ElseIf TypeOf value Is GBInteger Then
            Return DirectCast(value, GBInteger).Value
        End If
        If TypeOf value Is Date AndAlso Not _isSQLServer Then Return CDate(value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        Return value
    End Function

    ''' <summary>
    ''' Transactions nest: only the outermost Begin/End pair reaches the database, and the work is
    ''' rolled back if any EndTransaction of the nest was given False.
    ''' </summary>
    Public Function BeginTransaction() As Boolean
        Try
            If _transactionLevel = 0 Then
                _transaction = Connection.BeginTransaction()
                _transactionFailed = False
            End If
            _transactionLevel += 1
            Return True
        Catch ex As Exception
            ReportFailure(ex, "BeginTransaction", "")
            Return False
        End Try
    End Function

    Public Function EndTransaction(ByVal Result As Boolean) As Boolean
        If _transactionLevel = 0 Then
            SetError("No transaction to end", "GMDB", "EndTransaction", _dsn, ErrQuery)
            Return False
        End If
        If Not Result Then _transactionFailed = True
        _transactionLevel -= 1
        If _transactionLevel > 0 Then Return True
        Try
            If _transactionFailed Then
                _transaction.Rollback()
            Else
                _transaction.Commit()
            End If
            Return True
        Catch ex As Exception
            ReportFailure(ex, "EndTransaction", "")
            Return False
        Finally
            _transaction.Dispose()
            _transaction = Nothing
        End Try
    End Function

    ''' <summary>Writes the bytes of the file FilePath into Field of the rows of Table that WhereClause selects.</summary>
    Public Function UpdateBlob(ByVal Table As String, ByVal Field As String, ByVal WhereClause As String, ByVal FilePath As String) As Boolean
        Dim data() As Byte
        Try
            data = IO.File.ReadAllBytes(FilePath)
        Catch ex As Exception
            SetError(ex.Message, "GMDB", "UpdateBlob", FilePath, ErrQuery)
            Return False
        End Try
        Return UpdateBlob(Table, Field, WhereClause, data)
    End Function

    Public Function UpdateBlob(ByVal Table As String, ByVal Field As String, ByVal WhereClause As String, ByVal Data() As Byte) As Boolean
        Dim query As String = "UPDATE " & Table & " SET " & Field & " = @blob " & WhereClause
        Try
            Using command As Common.DbCommand = CreateCommand(query)
                AddParameter(command, "@blob", Data)
                command.ExecuteNonQuery()
            End Using
            Return True
        Catch ex As Exception
            ReportFailure(ex, "UpdateBlob", query)
            Return False
        End Try
    End Function

    ''' <summary>Inserts every row of Data into TableName, column by column of the same name.</summary>
    Public Sub InsertDataTable(ByVal Data As DataTable, ByVal TableName As String)
        Dim names As New List(Of String)
        Dim values As New List(Of String)
        For i As Integer = 0 To Data.Columns.Count - 1
            names.Add("[" & Data.Columns(i).ColumnName & "]")
            values.Add("@p" & i)
        Next
        Dim query As String = "INSERT INTO " & TableName & " (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", values) & ")"
        Try
            For Each row As DataRow In Data.Rows
                Using command As Common.DbCommand = CreateCommand(query)
                    For i As Integer = 0 To Data.Columns.Count - 1
                        AddParameter(command, "@p" & i, row(i))
                    Next
                    command.ExecuteNonQuery()
                End Using
            Next
        Catch ex As Exception
            ReportFailure(ex, "InsertDataTable", query)
        End Try
    End Sub

    Public Function TestConnection() As Boolean
        Try
            Using command As Common.DbCommand = CreateCommand("SELECT 1")
                command.ExecuteScalar()
            End Using
            Return True
        Catch ex As Exception
            SetError(ex.Message, "GMDB", "TestConnection", _dsn, ErrConnection)
            Return False
        End Try
    End Function

    ''' <summary>On SQL Server, string literals of the query become N'' (Unicode) literals.</summary>
    Public Function MakeQueryUnicode(ByVal Query As String) As String
        If Not _isSQLServer OrElse Query Is Nothing Then Return Query
        Dim result As New Text.StringBuilder
        Dim inLiteral As Boolean
        For i As Integer = 0 To Query.Length - 1
            Dim c As Char = Query(i)
            If c = "'"c AndAlso Not inLiteral AndAlso (i = 0 OrElse Char.ToUpperInvariant(Query(i - 1)) <> "N"c) Then result.Append("N"c)
            If c = "'"c Then inLiteral = Not inLiteral
            result.Append(c)
        Next
        Return result.ToString()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseConnection()
    End Sub

    Private Sub CloseConnection()
        If _transaction IsNot Nothing Then
            Try
                _transaction.Rollback()
            Catch
            End Try
            _transaction = Nothing
        End If
        _transactionLevel = 0
        If _connection IsNot Nothing Then
            _connection.Dispose()
            _connection = Nothing
        End If
    End Sub

    Private ReadOnly Property Connection() As Common.DbConnection
        Get
            If _connection Is Nothing OrElse _connection.State <> ConnectionState.Open Then
                Throw New InvalidOperationException("The database of DSN '" & _dsn & "' is not open")
            End If
            Return _connection
        End Get
    End Property

    Private Function CreateCommand(ByVal query As String) As Common.DbCommand
        Dim command As Common.DbCommand = Connection.CreateCommand()
        command.CommandText = AdaptQuery(If(_isSQLServer, query, DropView(query)), Not _isSQLServer)
        command.Transaction = _transaction
        Return command
    End Function

    ''' <summary>Access drops a view with DROP TABLE; SQLite wants DROP VIEW for it.</summary>
    Private Function DropView(ByVal query As String) As String
        Dim m As Text.RegularExpressions.Match = DropTable.Match(query)
        If Not m.Success Then Return query
        Using command As Common.DbCommand = Connection.CreateCommand()
            command.CommandText = "SELECT COUNT(*) FROM sqlite_master WHERE type = 'view' AND name = @name COLLATE NOCASE"
            AddParameter(command, "@name", m.Groups("name").Value.Trim("["c, "]"c))
            If CInt(command.ExecuteScalar()) > 0 Then Return "DROP VIEW " & m.Groups("name").Value
        End Using
        Return query
    End Function

    Private Function Fill(ByVal query As String, ByRef table As DataTable, ByVal method As String) As Boolean
        Try
            If table Is Nothing Then table = New DataTable()
            Using command As Common.DbCommand = CreateCommand(query)
                FillTable(command, table)
            End Using
            Return True
        Catch ex As Exception
            ReportFailure(ex, method, query)
            Return False
        End Try
    End Function

    Private Sub ReportFailure(ByVal ex As Exception, ByVal method As String, ByVal query As String)
        Dim lost As Boolean = _connection Is Nothing OrElse _connection.State <> ConnectionState.Open OrElse TypeOf ex Is IO.IOException OrElse TypeOf ex.InnerException Is IO.IOException
        SetError(ex.Message, "GMDB", method, query, If(lost, ErrConnection, ErrQuery))
    End Sub

#Region "Shared by GMDB, GMDBDAO, GMMessage and GSQLServer"
    ''' <summary>The one place where a failure is handed to GBasic's error object.</summary>
    Friend Shared Sub SetError(ByVal message As String, ByVal className As String, ByVal method As String, ByVal info As String, ByVal number As Integer)
        GBGlobal.GB.Error.InitWithString(message, GDeclaration.EErrorLevel.ELError, className, method, info, "", number)
    End Sub

    Friend Shared Sub AddParameter(ByVal command As Common.DbCommand, ByVal name As String, ByVal value As Object)
        Dim parameter As Common.DbParameter = command.CreateParameter()
        parameter.ParameterName = name
        parameter.Value = If(value, DBNull.Value)
        command.Parameters.Add(parameter)
    End Sub

    Friend Shared Sub FillTable(ByVal command As Common.DbCommand, ByVal table As DataTable)
        Dim adapter As Common.DbDataAdapter
        If TypeOf command Is Mono.Data.Sqlite.SqliteCommand Then
            adapter = New Mono.Data.Sqlite.SqliteDataAdapter(DirectCast(command, Mono.Data.Sqlite.SqliteCommand))
        Else
            adapter = New MySqlConnector.MySqlDataAdapter(DirectCast(command, MySqlConnector.MySqlCommand))
        End If
        Using adapter
            adapter.Fill(table)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the Access database at path, an SQLite file here. A file that does not exist yet is
    ''' created from the schema named like the file (GData.MDB: GData.sql), or else from the schema
    ''' named schemaName (a message file GMSydeLor.mdb from GMSydeLor.sql, another from GMessage.sql).
    ''' </summary>
    Friend Shared Function OpenAccessFile(ByVal path As String, ByVal schemaName As String) As Mono.Data.Sqlite.SqliteConnection
        If String.IsNullOrEmpty(path) Then Throw New ArgumentException("No database file given")
        path = GGBasic.LocalPath(path)
        Dim isNew As Boolean = Not IO.File.Exists(path)
        Dim schema As String = Nothing
        If isNew Then
            schema = FindSchema(IO.Path.GetFileNameWithoutExtension(path))
            If schema Is Nothing AndAlso schemaName IsNot Nothing Then schema = FindSchema(schemaName)
            If schema Is Nothing Then Throw New IO.FileNotFoundException("Database file not found, and no schema to create it: " & path)
            Dim folder As String = IO.Path.GetDirectoryName(IO.Path.GetFullPath(path))
            If Not IO.Directory.Exists(folder) Then IO.Directory.CreateDirectory(folder)
        End If
        If Not _jetFunctions Then
            Mono.Data.Sqlite.SqliteFunction.RegisterFunction(GetType(JetDateAdd))
            _jetFunctions = True
        End If
        Dim connection As New Mono.Data.Sqlite.SqliteConnection("Data Source=" & path)
        connection.Open()
        ' SQLite's automatic indexes ignore the RTRIM collation of a CHAR column (see RunScript) and lose rows in joins.
        Using command As New Mono.Data.Sqlite.SqliteCommand("PRAGMA automatic_index = OFF", connection)
            command.ExecuteNonQuery()
        End Using
        If isNew Then
            Try
                RunScript(connection, IO.File.ReadAllText(schema))
            Catch
                connection.Dispose()
                IO.File.Delete(path)
                Throw
            End Try
        End If
        Return connection
    End Function

    Private Shared _jetFunctions As Boolean

    ''' <summary>Jet's DateAdd(interval, number, date) for the SQL of Access databases, e.g. dateadd('d', 7, StartDate).</summary>
    <Mono.Data.Sqlite.SqliteFunction(Name:="DATEADD", Arguments:=3, FuncType:=Mono.Data.Sqlite.FunctionType.Scalar)>
    Private Class JetDateAdd
        Inherits Mono.Data.Sqlite.SqliteFunction

        Public Overrides Function Invoke(ByVal args() As Object) As Object
            If IsDBNull(args(2)) OrElse IsDBNull(args(1)) Then Return DBNull.Value
            Dim value As Date = If(TypeOf args(2) Is Date, CDate(args(2)), Date.Parse(CStr(args(2)), Globalization.CultureInfo.InvariantCulture))
            Return DateAdd(CStr(args(0)), CDbl(args(1)), value).ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>Opens database on the MariaDB server; a database that does not exist yet is created from the schema of that name.</summary>
    Friend Shared Function OpenServerDatabase(ByVal database As String) As MySqlConnector.MySqlConnection
        Dim connection As MySqlConnector.MySqlConnection = OpenServer()
        Try
            Dim exists As Boolean
            Using command As New MySqlConnector.MySqlCommand("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @name", connection)
                command.Parameters.AddWithValue("@name", database)
                exists = CInt(command.ExecuteScalar()) > 0
            End Using
            If Not exists Then
                Dim schema As String = FindSchema(database)
                If schema Is Nothing Then Throw New InvalidOperationException("Database not found, and no schema to create it: " & database)
                Using command As New MySqlConnector.MySqlCommand("CREATE DATABASE [" & database & "]", connection)
                    command.ExecuteNonQuery()
                End Using
                connection.ChangeDatabase(database)
                Try
                    RunScript(connection, IO.File.ReadAllText(schema))
                Catch
                    Using command As New MySqlConnector.MySqlCommand("DROP DATABASE [" & database & "]", connection)
                        command.ExecuteNonQuery()
                    End Using
                    Throw
                End Try
            Else
                connection.ChangeDatabase(database)
            End If
            Return connection
        Catch
            connection.Dispose()
            Throw
        End Try
    End Function

    ''' <summary>
    ''' Opens a session on the MariaDB server that stands for every SQL Server here. The server is
    ''' named by the setting GBASIC_SQLSERVER ("host" or "host:port", default this machine), the
    ''' login by GBASIC_SQLUSER (default root) and GBASIC_SQLPASSWORD (default none), never by the
    ''' server name a DSN or ini holds.
    ''' </summary>
    Friend Shared Function OpenServer() As MySqlConnector.MySqlConnection
        Dim server As String = Environment.GetEnvironmentVariable("GBASIC_SQLSERVER")
        If String.IsNullOrEmpty(server) Then server = "127.0.0.1"
        Dim builder As New MySqlConnector.MySqlConnectionStringBuilder()
        Dim parts() As String = server.Split(":"c)
        builder.Server = parts(0)
        If parts.Length > 1 Then builder.Port = CUInt(parts(1))
        builder.UserID = If(Environment.GetEnvironmentVariable("GBASIC_SQLUSER"), "root")
        builder.Password = If(Environment.GetEnvironmentVariable("GBASIC_SQLPASSWORD"), "")
        builder.AllowUserVariables = True
        builder.NoBackslashEscapes = True
        Dim connection As New MySqlConnector.MySqlConnection(builder.ConnectionString)
        connection.Open()
        Using command As New MySqlConnector.MySqlCommand("SET sql_mode='MSSQL,NO_BACKSLASH_ESCAPES'", connection)
            command.ExecuteNonQuery()
        End Using
        Return connection
    End Function

    ''' <summary>
    ''' The schema file name.sql that a library ships beside its code: looked for under the folder
    ''' of GBasic and of the program, in any subfolder, whatever the case of its name.
    ''' </summary>
    Friend Shared Function FindSchema(ByVal name As String) As String
        Dim folders As New List(Of String)
        folders.Add(IO.Path.GetDirectoryName(GetType(GMDB).Assembly.Location))
        folders.Add(AppDomain.CurrentDomain.BaseDirectory)
        For Each folder As String In folders
            If String.IsNullOrEmpty(folder) OrElse Not IO.Directory.Exists(folder) Then Continue For
            For Each file As String In IO.Directory.GetFiles(folder, "*.sql", IO.SearchOption.AllDirectories)
                If String.Equals(IO.Path.GetFileNameWithoutExtension(file), name, StringComparison.OrdinalIgnoreCase) Then Return file
            Next
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Runs a schema script, one statement per ';', lines starting with -- left out. On SQLite a
    ''' CHAR(n) column gets the RTRIM collation, so that it compares without its trailing spaces as
    ''' SQL Server and MariaDB compare a CHAR.
    ''' </summary>
    Friend Shared Sub RunScript(ByVal connection As Common.DbConnection, ByVal script As String)
        If TypeOf connection Is Mono.Data.Sqlite.SqliteConnection Then script = Text.RegularExpressions.Regex.Replace(script, "\bCHAR\(\d+\)", "$0 COLLATE RTRIM", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim lines As New Text.StringBuilder
        For Each line As String In script.Split(ControlChars.Lf)
            If Not line.TrimStart().StartsWith("--") Then lines.AppendLine(line)
        Next
        For Each statement As String In lines.ToString().Split(";"c)
            If statement.Trim().Length = 0 Then Continue For
            Using command As Common.DbCommand = connection.CreateCommand()
                command.CommandText = statement
                command.ExecuteNonQuery()
            End Using
        Next
    End Sub

    ''' <summary>
    ''' The one place where the SQL of the code is adapted to the engines here, for what they
    ''' cannot parse, outside 'literals', "names" and [names]:
    ''' SELECT [DISTINCT] TOP n ... becomes SELECT [DISTINCT] ... LIMIT n at the end of that SELECT;
    ''' + or Jet's &amp; beside a string literal or a string function (LTRIM, RTRIM, TRIM, CStr) joins texts: it becomes ||;
    ''' on SQLite, the SELECTs of CREATE VIEW v AS (SELECT ...) [UNION (SELECT ...)], and of a query
    ''' (SELECT ...) UNION (SELECT ...) [ORDER BY ...], lose their parentheses, which SQLite cannot parse;
    ''' on MariaDB (SQL Server), the column names Usage, RegExp and MaxValue, which it reserves, are bracketed,
    ''' and the table name Limit on both engines, and a select list's alias = expression becomes expression AS alias there;
    ''' ALTER TABLE t ADD a ..., b ... becomes one ADD per column (one statement per column on SQLite);
    ''' SELECT ... INTO t FROM ... becomes CREATE TABLE t AS SELECT ... FROM ...; and, on SQLite
    ''' (Access), Jet's other Access file, t IN 'file', is attached for the statement, and
    ''' UPDATE t INNER JOIN j ON c SET t.a = j.a becomes UPDATE t SET a = j.a FROM j WHERE c;
    ''' on SQLite, Jet's integer division a \ b and a mod b become a / b and a % b;
    ''' Jet's IsNull(x) becomes (x IS NULL) on both engines, and so do x = NULL and x &lt;&gt; NULL
    ''' (IS NOT NULL), as GBasic writes the null date, outside the assignments of a SET.
    ''' </summary>
    Friend Shared Function AdaptQuery(ByVal query As String, ByVal access As Boolean) As String
        If query Is Nothing Then Return Nothing
        Dim view As Text.RegularExpressions.Match = CreateViewInParentheses.Match(query)
        If access AndAlso view.Success Then query = view.Groups("head").Value & UnwrapSelects(view.Groups("body").Value)
        If access AndAlso Not view.Success AndAlso query.TrimStart().StartsWith("(") Then query = UnwrapSelects(query)
        Dim alter As Text.RegularExpressions.Match = AlterTableAdd.Match(query)
        If alter.Success Then
            Dim columns As List(Of String) = SplitTopLevel(alter.Groups("columns").Value)
            If columns.Count > 1 Then
                If access Then
                    Return String.Join("; ", columns.Select(Function(column) AdaptQuery(alter.Groups("head").Value & column, access)))
                End If
                query = alter.Groups("head").Value & String.Join(", ADD ", columns)
            End If
        End If
        Dim file As String = Nothing
        Dim m As Text.RegularExpressions.Match = UpdateJoin.Match(query)
        If access AndAlso m.Success Then
            Dim table As String = m.Groups("table").Value
            Dim assignments As String = Text.RegularExpressions.Regex.Replace(m.Groups("set").Value, "(^|,)\s*" & Text.RegularExpressions.Regex.Escape(table) & "\.", "$1 ", Text.RegularExpressions.RegexOptions.IgnoreCase)
            query = "UPDATE " & table & " SET " & assignments & " FROM " & m.Groups("join").Value & " WHERE " & m.Groups("on").Value
        End If
        m = FromOtherFile.Match(query)
        If access AndAlso m.Success Then
            file = m.Groups("file").Value
            query = query.Substring(0, m.Index) & "FROM jet." & m.Groups("table").Value & query.Substring(m.Index + m.Length)
        End If
        m = SelectInto.Match(query)
        If m.Success Then
            Dim table As String = m.Groups("table").Value
            If access AndAlso m.Groups("file").Success Then
                file = m.Groups("file").Value
                table = "jet." & table
            End If
            query = "CREATE TABLE " & table & " AS SELECT " & m.Groups("columns").Value & " " & m.Groups("rest").Value
        End If
        If file IsNot Nothing Then
            file = GGBasic.LocalPath(file.Replace("''", "'")).Replace("'", "''")
            Return "ATTACH DATABASE '" & file & "' AS jet; " & AdaptQuery(query, access) & "; DETACH DATABASE jet"
        End If
        Dim result As New Text.StringBuilder(query.Length + 16)
        Dim limits As New Stack(Of KeyValuePair(Of Integer, String))
        Dim depth As Integer
        Dim i As Integer
        Dim assigning As Boolean
        Do While i < query.Length
            Dim c As Char = query(i)
            If c = "'"c OrElse c = """"c OrElse c = "["c Then
                Dim closing As Char = If(c = "["c, "]"c, c)
                Dim last As Integer = query.IndexOf(closing, i + 1)
                Do While last > 0 AndAlso c <> "["c AndAlso last + 1 < query.Length AndAlso query(last + 1) = closing
                    last = query.IndexOf(closing, last + 2)
                Loop
                If last < 0 Then last = query.Length - 1
                result.Append(query, i, last - i + 1)
                i = last + 1
            ElseIf c = "("c Then
                depth += 1
                result.Append(c)
                i += 1
            ElseIf c = ")"c Then
                Do While limits.Count > 0 AndAlso limits.Peek().Key = depth
                    result.Append(" LIMIT " & limits.Pop().Value)
                Loop
                depth -= 1
                result.Append(c)
                i += 1
            ElseIf (c = "+"c OrElse c = "&"c) AndAlso (PreviousNonSpace(result) = "'"c OrElse NextNonSpace(query, i + 1) = "'"c OrElse TextCallBefore.IsMatch(result.ToString()) OrElse TextCallAfter.IsMatch(query, i + 1)) Then
                result.Append("||")
                i += 1
            ElseIf (c = "<"c OrElse (c = "="c AndAlso Not assigning AndAlso "<>!".IndexOf(query(Math.Max(i - 1, 0))) < 0)) AndAlso NullComparison.IsMatch(query, i) Then
                result.Append(If(c = "<"c, " IS NOT NULL", " IS NULL"))
                i += NullComparison.Match(query, i).Length
            ElseIf access AndAlso c = "\"c Then
                result.Append("/"c)
                i += 1
            ElseIf Char.IsLetter(c) OrElse c = "_"c Then
                Dim start As Integer = i
                Do While i < query.Length AndAlso (Char.IsLetterOrDigit(query(i)) OrElse query(i) = "_"c)
                    i += 1
                Loop
                Dim word As String = query.Substring(start, i - start)
                If word.Equals("IsNull", StringComparison.OrdinalIgnoreCase) AndAlso NextNonSpace(query, i) = "("c Then
                    Dim first As Integer = query.IndexOf("("c, i)
                    Dim last As Integer = ClosingParenthesis(query, first)
                    If last > 0 AndAlso SplitTopLevel(query.Substring(first + 1, last - first - 1)).Count = 1 Then
                        query = query.Substring(0, start) & "(" & query.Substring(first + 1, last - first - 1) & " IS NULL)" & query.Substring(last + 1)
                        i = start
                        Continue Do
                    End If
                End If
                Dim aliased As Text.RegularExpressions.Match = AliasedExpression.Match(query, i)
                If Not access AndAlso Not assigning AndAlso aliased.Success AndAlso AliasPlace.IsMatch(result.ToString()) Then
                    query = query.Substring(0, start) & aliased.Groups("expression").Value.TrimEnd() & " AS " & word & query.Substring(i + aliased.Length)
                    i = start
                    Continue Do
                End If
                If access AndAlso word.Equals("mod", StringComparison.OrdinalIgnoreCase) Then word = "%"
                If word.Equals("SET", StringComparison.OrdinalIgnoreCase) OrElse word.Equals("WHERE", StringComparison.OrdinalIgnoreCase) Then assigning = word.Equals("SET", StringComparison.OrdinalIgnoreCase)
                result.Append(If((Not access AndAlso ServerReservedWords.Contains(word)) OrElse word.Equals("Limit", StringComparison.OrdinalIgnoreCase), "[" & word & "]", word))
                If word.Equals("SELECT", StringComparison.OrdinalIgnoreCase) Then
                    Dim top As Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(query.Substring(i), "^(\s+(?:DISTINCT|ALL))?\s+TOP\s+(\d+)\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
                    If top.Success Then
                        result.Append(top.Groups(1).Value)
                        limits.Push(New KeyValuePair(Of Integer, String)(depth, top.Groups(2).Value))
                        i += top.Length
                    End If
                End If
            Else
                result.Append(c)
                i += 1
            End If
        Loop
        If limits.Count > 0 Then
            Dim sql As String = result.ToString().TrimEnd()
            Dim semicolon As Boolean = sql.EndsWith(";")
            If semicolon Then sql = sql.Substring(0, sql.Length - 1)
            result.Clear()
            result.Append(sql)
            Do While limits.Count > 0
                result.Append(" LIMIT " & limits.Pop().Value)
            Loop
            If semicolon Then result.Append(";"c)
        End If
        Return result.ToString()
    End Function

    Private Shared ReadOnly SelectInto As New Text.RegularExpressions.Regex("^\s*SELECT\s+(?<columns>(?:(?!\bFROM\b).)+?)\s+INTO\s+(?<table>\[[^\]]+\]|\w+)(\s+IN\s+'(?<file>(?:[^']|'')*)')?\s+(?<rest>FROM\s.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
    Private Shared ReadOnly UpdateJoin As New Text.RegularExpressions.Regex("^\s*UPDATE\s+(?<table>\w+)\s+INNER\s+JOIN\s+(?<join>\w+)\s+ON\s+(?<on>.+?)\s*\bSET\s+(?<set>.+)$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
    Private Shared ReadOnly CreateViewInParentheses As New Text.RegularExpressions.Regex("^(?<head>\s*CREATE\s+VIEW\s+\S+\s+AS\s+)(?<body>\(.*)$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
    ''' <summary>Column names of the code that MariaDB reserves (SQL Server and Access do not): bracketed there.</summary>
    Private Shared ReadOnly ServerReservedWords As New HashSet(Of String)({"Usage", "RegExp", "MaxValue"}, StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly AlterTableAdd As New Text.RegularExpressions.Regex("^(?<head>\s*ALTER\s+TABLE\s+(?:\[[^\]]+\]|\w+)\s+ADD\s+)(?!CONSTRAINT\b)(?<columns>.+?)\s*;?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase Or Text.RegularExpressions.RegexOptions.Singleline)
    Private Shared ReadOnly DropTable As New Text.RegularExpressions.Regex("^\s*DROP\s+TABLE\s+(?<name>\[[^\]]+\]|\w+)\s*;?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
    ''' <summary>A call of a string function that ends the SQL read so far, or that starts at the place given.</summary>
    Private Shared ReadOnly TextCallBefore As New Text.RegularExpressions.Regex("\b(?:LTRIM|RTRIM|TRIM|CStr)\s*\((?>[^()']+|'[^']*'|\((?<d>)|\)(?<-d>))*(?(d)(?!))\)\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private Shared ReadOnly TextCallAfter As New Text.RegularExpressions.Regex("\G\s*(?:LTRIM|RTRIM|TRIM|CStr)\s*\(", Text.RegularExpressions.RegexOptions.IgnoreCase)
    ''' <summary>SQL Server's alias = expression of a select list: the = and the expression, up to the next comma, closing parenthesis or FROM at its level.</summary>
    Private Shared ReadOnly AliasedExpression As New Text.RegularExpressions.Regex("\G\s*=\s*(?<expression>(?>'(?:[^']|'')*'|\[[^\]]*\]|\((?<d>)|\)(?<-d>)|(?(d)[^()'\[]|(?!\s*\bFROM\b)[^(),'\[]))+)", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private Shared ReadOnly AliasPlace As New Text.RegularExpressions.Regex("(?:\bSELECT(?:\s+(?:DISTINCT|ALL))?|,)\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private Shared ReadOnly NullComparison As New Text.RegularExpressions.Regex("\G(?:<>|=)\s*NULL\b", Text.RegularExpressions.RegexOptions.IgnoreCase)
    Private Shared ReadOnly FromOtherFile As New Text.RegularExpressions.Regex("\bFROM\s+(?<table>\[[^\]]+\]|\w+)\s+IN\s+'(?<file>(?:[^']|'')*)'", Text.RegularExpressions.RegexOptions.IgnoreCase)

    ''' <summary>
    ''' Body with the parentheses around each SELECT at its outer level left out, and around each
    ''' group of them: ((SELECT a) UNION (SELECT b)) UNION (SELECT c) becomes SELECT a UNION SELECT b UNION SELECT c.
    ''' </summary>
    Private Shared Function UnwrapSelects(ByVal body As String) As String
        Dim result As New Text.StringBuilder(body.Length)
        Dim depth As Integer
        Dim start As Integer
        Dim literal As Char = ControlChars.NullChar
        For i As Integer = 0 To body.Length - 1
            Dim c As Char = body(i)
            If literal <> ControlChars.NullChar Then
                If c = literal Then literal = ControlChars.NullChar
            ElseIf c = "'"c OrElse c = """"c Then
                literal = c
            ElseIf c = "("c Then
                depth += 1
                If depth = 1 Then start = i : Continue For
            ElseIf c = ")"c AndAlso depth > 0 Then
                depth -= 1
                If depth = 0 Then
                    Dim inner As String = body.Substring(start + 1, i - start - 1)
                    If inner.TrimStart().StartsWith("(") Then
                        result.Append(" " & UnwrapSelects(inner) & " ")
                    ElseIf inner.TrimStart().StartsWith("SELECT", StringComparison.OrdinalIgnoreCase) Then
                        result.Append(" " & inner & " ")
                    Else
                        result.Append("(" & inner & ")")
                    End If
                    Continue For
                End If
            End If
            If depth = 0 Then result.Append(c)
        Next
        Return result.ToString()
    End Function

    ''' <summary>The parts of a list separated by commas outside parentheses and literals.</summary>
    Private Shared Function SplitTopLevel(ByVal list As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim depth As Integer
        Dim start As Integer
        Dim literal As Char = ControlChars.NullChar
        For i As Integer = 0 To list.Length - 1
            Dim c As Char = list(i)
            If literal <> ControlChars.NullChar Then
                If c = literal Then literal = ControlChars.NullChar
            ElseIf c = "'"c Then
                literal = c
            ElseIf c = "("c Then
                depth += 1
            ElseIf c = ")"c Then
                depth -= 1
            ElseIf c = ","c AndAlso depth = 0 Then
                parts.Add(list.Substring(start, i - start).Trim())
                start = i + 1
            End If
        Next
        parts.Add(list.Substring(start).Trim())
        Return parts
    End Function

    ''' <summary>The place of the parenthesis that closes the one at open, outside literals and [names]; -1 if none.</summary>
    Private Shared Function ClosingParenthesis(ByVal sql As String, ByVal open As Integer) As Integer
        Dim depth As Integer
        Dim literal As Char = ControlChars.NullChar
        For i As Integer = open To sql.Length - 1
            Dim c As Char = sql(i)
            If literal <> ControlChars.NullChar Then
                If c = literal Then literal = ControlChars.NullChar
            ElseIf c = "'"c OrElse c = """"c OrElse c = "["c Then
                literal = If(c = "["c, "]"c, c)
            ElseIf c = "("c Then
                depth += 1
            ElseIf c = ")"c Then
                depth -= 1
                If depth = 0 Then Return i
            End If
        Next
        Return -1
    End Function

    Private Shared Function PreviousNonSpace(ByVal buffer As Text.StringBuilder) As Char
        For i As Integer = buffer.Length - 1 To 0 Step -1
            If Not Char.IsWhiteSpace(buffer(i)) Then Return buffer(i)
        Next
        Return ControlChars.NullChar
    End Function

    Private Shared Function NextNonSpace(ByVal sql As String, ByVal start As Integer) As Char
        For i As Integer = start To sql.Length - 1
            If Not Char.IsWhiteSpace(sql(i)) Then Return sql(i)
        Next
        Return ControlChars.NullChar
    End Function
#End Region
End Class
