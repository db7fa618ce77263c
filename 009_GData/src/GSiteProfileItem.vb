''' <summary>
''' One profile entry: descriptor type, enabled flag, database type and server name.
''' </summary>
Public Class GSiteProfileItem
    Public ItemType As GDeclaration.EDatabaseDescriptor
    Public Enabled As Boolean
    Public DatabaseType As GDeclaration.EProfileItemDatabaseType
    Public ServerName As String
End Class
