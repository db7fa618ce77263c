''' <summary>
''' Administration of a SQL Server: here the MariaDB server of GMDB.OpenServer, whatever server
''' and login the code names (the SQL Server logins do not exist on it).
''' </summary>
Public Class GSQLServer
    ''' <summary>
    ''' Set by Connect and shared by every query of the class; it is Nothing after a failed Connect.
    ''' </summary>
    Private _connection As MySqlConnector.MySqlConnection

    Public Function Connect(ByVal Server As String, ByVal UserName As String, ByVal Password As String) As Boolean
        ' A repeated Connect first disposes the earlier connection, so only one stays open.
        If _connection IsNot Nothing Then _connection.Dispose()
        Try
            ' GMDB.OpenServer chooses the server and login itself: Server appears only in the
            ' error report, and UserName and Password are not used.
            _connection = GMDB.OpenServer()
            Return True
        Catch ex As Exception
            ' Cleared so that later calls do not run on a connection that was never opened.
            _connection = Nothing
            GMDB.SetError(ex.Message, "GSQLServer", "Connect", Server, GMDB.ErrConnection)
            Return False
        End Try
    End Function

    Public Function IsExistDatabase(ByVal DataBaseName As String) As Boolean
        Try
            ' The name is bound as a parameter, so it is compared as a value and not spliced into
            ' the SQL text.
            Using command As New MySqlConnector.MySqlCommand("SELECT COUNT(*) FROM information_schema.SCHEMATA WHERE SCHEMA_NAME = @name", _connection)
                command.Parameters.AddWithValue("@name", DataBaseName)
                Return CInt(command.ExecuteScalar()) > 0
            End Using
        Catch ex As Exception
            GMDB.SetError(ex.Message, "GSQLServer", "IsExistDatabase", DataBaseName, GMDB.ErrConnection)
            Return False
        End Try
    End Function

    ''' <summary>MariaDB cannot rename a database: a new one is made, every table moved into it, and the old one dropped.</summary>
    Public Function RenameDatabase(ByVal OldName As String, ByVal NewName As String) As Boolean
        Try
            ' The table names are collected and the reader is closed before any rename runs,
            ' because one connection carries only one open reader at a time.
            Dim tables As New List(Of String)
            Using command As New MySqlConnector.MySqlCommand("SELECT TABLE_NAME FROM information_schema.TABLES WHERE TABLE_SCHEMA = @name", _connection)
                command.Parameters.AddWithValue("@name", OldName)
                Using reader As MySqlConnector.MySqlDataReader = command.ExecuteReader()
                    While reader.Read()
                        tables.Add(reader.GetString(0))
                    End While
                End Using
            End Using
            ' The steps run in order: create, move each table, then drop. If a step throws, the
            ' rest are skipped, so the old database is dropped only after every table has moved.
            Execute("CREATE DATABASE [" & NewName & "]")
            For Each table As String In tables
                Execute("RENAME TABLE [" & OldName & "].[" & table & "] TO [" & NewName & "].[" & table & "]")
            Next
            Execute("DROP DATABASE [" & OldName & "]")
            Return True
        Catch ex As Exception
            ' Both names go into the error report, separated by a space.
            GMDB.SetError(ex.Message, "GSQLServer", "RenameDatabase", OldName & " " & NewName, GMDB.ErrQuery)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Statements that return no rows run on the shared connection, and their exceptions pass to
    ''' the caller's Catch.
    ''' </summary>
    Private Sub Execute(ByVal query As String)
        Using command As New MySqlConnector.MySqlCommand(query, _connection)
            command.ExecuteNonQuery()
        End Using
    End Sub
End Class
