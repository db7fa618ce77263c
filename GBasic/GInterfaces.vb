''' <summary>A component that keeps client photos in a folder of its own.</summary>
Public Interface IPhotoPath
    ReadOnly Property HasPhotoPath() As Boolean
    Property PhotoPath() As String
End Interface

''' <summary>A component whose database can be configured (DSN, kind, SQL Server names, scripts).</summary>
Public Interface IDatabaseConfigurator
    Inherits IPhotoPath
    ReadOnly Property DSN() As String
    ReadOnly Property BaseType() As GDeclaration.EDBDriverType
    Function MakeQueryUnicode(ByVal query As String) As String
    Function GetDSN(ByVal CompanyCode As String) As GDsn
    ReadOnly Property DataTransfertScriptName() As String
    ReadOnly Property ScriptName() As String
    ReadOnly Property SQLServerDBName(ByVal CompanyCode As String) As String
    ReadOnly Property SQLServerFileName(ByVal CompanyCode As String, ByVal SeasonCode As String) As String
End Interface

''' <summary>A component connected to a database server.</summary>
Public Interface IServerManager
    Function ConnectDB() As Boolean
    Sub DisconnectDB()
    ReadOnly Property IsConnected() As Boolean
    ReadOnly Property Name() As String
    Function Reconnect() As Boolean
    ReadOnly Property JobType() As GDeclaration.EDBJob
End Interface
