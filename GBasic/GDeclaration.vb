''' <summary>
''' The enums and constants of GBasic that the parts reach as GBasic.GDeclaration.X.
''' Each meaning has one name: the spelling most callers use (GBasic/NAMES.md lists the
''' spellings it replaces). Values come from the code that stores or compares them.
''' </summary>
Public Module GDeclaration

    ''' <summary>Severity of a GError. CType(0/1, EErrorLevel) appear in the callers.</summary>
    Public Enum EErrorLevel
        EInfo = 0
        ELError = 1
        EErrorWarning = 2
        Critical = 3
    End Enum

    ''' <summary>
    ''' The kind of database behind a GMDB/GDsn: Access (.mdb, served here by SQLite) or
    ''' SQL Server (served here by MariaDB). Access is 0: the callers reset a driver variable
    ''' to 0 before a lookup.
    ''' </summary>
    Public Enum EDBDriverType
        EDDriverADOAccess = 0
        EDBSQLServer = 1
    End Enum

    Public Enum ESortDirection
        Ascending = 0
        Descending = 1
    End Enum

    ''' <summary>Currency rounding rule, read from the BusinessRoundRule/CashRoundRule columns.</summary>
    Public Enum ERoundDoubleMode
        ERDMNearest = 0
        ERDMUp = 1
        ERDMDown = 2
    End Enum

    ''' <summary>InfoType of the rows of tmpInfoLabel (0 list item, 1 cash desk model).</summary>
    Public Enum EConfigInfos
        ECIStatus = 0
        ECICashDeskModel = 1
    End Enum

    ''' <summary>InfoType of a user list item in tmpInfoLabel.</summary>
    Public Enum ELInfo
        ELIUser = 0
    End Enum

    ''' <summary>InfoType of an info list item in tmpInfoLabel.</summary>
    Public Enum EInfoType
        INFOITEM = 0
    End Enum

    ''' <summary>What a database connection is opened for (GMDB.Init).</summary>
    Public Enum EDBJob
        None = 0
        EDBJClient = 1
    End Enum

    ''' <summary>Bound value of an empty criteria combo.</summary>
    Public Enum ECriteriaType
        ETEmpty = 0
    End Enum

    ''' <summary>
    ''' Message domains that fill the criteria combos, those of SydeLor's message file where its
    ''' screens bind them: EGWGCDCriteriaList and EGWGCDSendToHome.
    ''' </summary>
    Public Enum EComboDomain
        EDMEgal = 1
        EDMInfoDeviceModel = 3
    End Enum

    ''' <summary>Message domain of the date criteria combos: SydeLor's EGWGCDCriteriaList, as its payment-order list binds it.</summary>
    Public Const ELEDate As Integer = 1

    ''' <summary>Compression of ZIPFiles: EZFStore stores, EZFMin compresses least.</summary>
    Public Enum EZipFactor
        EZFStore = 0
        EZFMin = 1
    End Enum

    Public Enum ETicketType
        ETTNone = 0
        ETTSimpleTicket = 1
        ETTPackage = 2
    End Enum

    Public Enum ESortOrder
        ESOAsc = 0
        ESORepresentation = 1
        ESOCustom = 2
    End Enum

End Module

''' <summary>Relation criteria of the order screens; REIgnored means "no criterion".</summary>
Public Enum GRelation
    REIgnored = 0
End Enum
