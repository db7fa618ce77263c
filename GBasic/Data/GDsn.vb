''' <summary>
''' An ODBC data source name, kept where ODBC keeps it in the registry:
''' Software\ODBC\ODBC.INI\&lt;name&gt; with Driver, and DBQ (Access file) or Server and Database
''' (SQL Server); under HKEY_CURRENT_USER, or HKEY_LOCAL_MACHINE for a system DSN.
''' </summary>
Public Class GDsn
    ''' <summary>
    ''' Type reports SQL Server only for a Driver that contains the SQL Server driver name; every
    ''' other driver, and an empty one, counts as Access.
    ''' </summary>
    Friend Const AccessType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.EDDriverADOAccess
    Friend Const SQLServerType As GDeclaration.EDBDriverType = GDeclaration.EDBDriverType.EDBSQLServer
    Private Const AccessDriver As String = "Microsoft Access Driver (*.mdb)"
    Private Const SQLServerDriver As String = "SQL Server"
    Private Const OdbcKey As String = "Software\ODBC\ODBC.INI\"

    Private _name As String = ""
    Private _driver As String = ""
    Private _accessDBQ As String = ""
    Private _sqlServer As String = ""
    Private _sqlDatabase As String = ""

    Public ReadOnly Property Name() As String
        Get
            Return _name
        End Get
    End Property

    Public ReadOnly Property [Type]() As GDeclaration.EDBDriverType
        Get
            ' The match is a case-insensitive substring test, so a driver text such as "sql
            ' server" or any longer name containing it gives SQLServerType.
            Return If(_driver.IndexOf(SQLServerDriver, StringComparison.OrdinalIgnoreCase) >= 0, SQLServerType, AccessType)
        End Get
    End Property

    Public ReadOnly Property AccessDBQ() As String
        Get
            Return _accessDBQ
        End Get
    End Property

    Public ReadOnly Property SQLServer() As String
        Get
            Return _sqlServer
        End Get
    End Property

    Public ReadOnly Property SQLDatabase() As String
        Get
            Return _sqlDatabase
        End Get
    End Property

    ''' <summary>Makes this an Access DSN on the file DBQ; Save or AddNew stores it.</summary>
    Public Sub InitAccess(ByVal Name As String, ByVal DBQ As String)
        ' The SQL Server fields are cleared so that Type and Save treat this strictly as Access
        ' and carry over nothing from an earlier Find.
        _name = Name
        _driver = AccessDriver
        _accessDBQ = DBQ
        _sqlServer = ""
        _sqlDatabase = ""
    End Sub

    ''' <summary>Reads the DSN Name back; DriverType receives its kind.</summary>
    Public Function Find(ByVal Name As String, Optional ByRef DriverType As GDeclaration.EDBDriverType = Nothing) As Boolean
        If String.IsNullOrEmpty(Name) Then Return False
        ' The current user is searched before the machine, so a user DSN hides a system DSN of the
        ' same name.
        For Each root As Microsoft.Win32.RegistryKey In New Microsoft.Win32.RegistryKey() {Microsoft.Win32.Registry.CurrentUser, Microsoft.Win32.Registry.LocalMachine}
            Using key As Microsoft.Win32.RegistryKey = root.OpenSubKey(OdbcKey & Name)
                If key IsNot Nothing Then
                    _name = Name
                    ' Absent values read as "", so a found DSN without Driver is typed as Access.
                    _driver = CStr(key.GetValue("Driver", ""))
                    _accessDBQ = CStr(key.GetValue("DBQ", ""))
                    _sqlServer = CStr(key.GetValue("Server", ""))
                    _sqlDatabase = CStr(key.GetValue("Database", ""))
                    ' DriverType is taken from Type, after the fields have just been reloaded from
                    ' the key.
                    DriverType = Me.Type
                    Return True
                End If
            End Using
        Next
        ' When neither root holds the name, the fields keep their earlier values.
        Return False
    End Function

    Public Function AddNew(ByVal SystemDsn As Boolean) As Boolean
        Return Save(SystemDsn)
    End Function

    ''' <summary>Stores the DSN, over any DSN of the same name.</summary>
    Public Function Save(ByVal SystemDsn As Boolean) As Boolean
        Try
            ' CreateSubKey opens the key when it exists, which lets Save overwrite a DSN of the
            ' same name.
            Using key As Microsoft.Win32.RegistryKey = Root(SystemDsn).CreateSubKey(OdbcKey & _name)
                key.SetValue("Driver", _driver)
                ' The values of the other kind are deleted, with no error when absent, so a DSN
                ' that changed kind keeps no DBQ beside Server, or the reverse.
                If Me.Type = SQLServerType Then
                    key.SetValue("Server", _sqlServer)
                    key.SetValue("Database", _sqlDatabase)
                    key.DeleteValue("DBQ", False)
                Else
                    key.SetValue("DBQ", _accessDBQ)
                    key.DeleteValue("Server", False)
                    key.DeleteValue("Database", False)
                End If
            End Using
            Return True
        Catch ex As Exception
            ' Registry failures are reported through GMDB's shared error path as a query error,
            ' never as a lost connection.
            GMDB.SetError(ex.Message, "GDsn", "Save", _name, GMDB.ErrQuery)
            Return False
        End Try
    End Function

    Public Sub Delete(Optional ByVal SystemDsn As Boolean = False)
        ' With no name, the subkey would be ODBC.INI itself, so nothing is deleted.
        If _name = "" Then Return
        Root(SystemDsn).DeleteSubKeyTree(OdbcKey & _name, False)
    End Sub

    ''' <summary>The stored DSN Name, or Nothing if there is none.</summary>
    Public Shared Function GetDSN(ByVal Name As String) As GDsn
        Dim dsn As New GDsn
        ' A Nothing result is what ConnectDB and GMDB.Init read as "no such DSN".
        If dsn.Find(Name) Then Return dsn
        Return Nothing
    End Function

    Public Shared Function MakeDsnAccess(ByVal Name As String, ByVal DBQ As String) As GDsn
        Dim dsn As New GDsn
        ' Nothing is stored here; ConnectDB follows this with Save(False), which writes a user
        ' DSN.
        dsn.InitAccess(Name, DBQ)
        Return dsn
    End Function

    Public Shared Function MakeDsnSQLServer(ByVal Name As String, ByVal Server As String, ByVal Database As String) As GDsn
        Dim dsn As New GDsn
        ' _accessDBQ keeps its initial "", so Save deletes any DBQ value.
        dsn._name = Name
        dsn._driver = SQLServerDriver
        dsn._sqlServer = Server
        dsn._sqlDatabase = Database
        Return dsn
    End Function

    Private Shared Function Root(ByVal SystemDsn As Boolean) As Microsoft.Win32.RegistryKey
        Return If(SystemDsn, Microsoft.Win32.Registry.LocalMachine, Microsoft.Win32.Registry.CurrentUser)
    End Function
End Class
