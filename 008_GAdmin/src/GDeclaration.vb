''' <summary>
''' The enums of GAdmin that its files reach as GDeclaration.X.
''' </summary>
Public Class GDeclaration
    ''' <summary>How MoveSeason treats the source: ChangeTarget also moves Admin and removes the
    ''' emptied root, CloseCurrent removes the emptied root, SetCurrent does neither.</summary>
    Public Enum MoveSeasonMode
        ChangeTarget = 0
        CloseCurrent = 1
        SetCurrent = 2
    End Enum

    ''' <summary>What the database screens are opened for (ShowDBCreate: a new database).</summary>
    Public Enum EDBCreateMode
        EDBCCreate = 0
    End Enum
End Class
