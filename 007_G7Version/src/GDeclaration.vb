''' <summary>
''' Holds a project-wide enum of database driver kinds, backed by Integer.
''' </summary>
Module GDeclaration
    Public Enum EDBDriverType As Integer
        ''' <summary>
        ''' Values are implicit, so EDBDTNoType is 0, EDBDTAccess 1 and EDBDTSQLServer 2.
        ''' </summary>
        EDBDTNoType
        EDBDTAccess
        EDBDTSQLServer
    End Enum
End Module
