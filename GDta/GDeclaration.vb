''' <summary>The DTA library's enums that the DTA contractor service (025) names.</summary>
Public Module GDeclaration
    ''' <summary>The access control a session's company works with: W370 is the SD370 system, NAC one reached by the HS2 handshake only.</summary>
    Public Enum EControlType
        W370
        NAC
    End Enum

    ''' <summary>The web method a session was opened for.</summary>
    Public Enum EContractorService
        GetProductCatalog
        BookOrders
        CancelItems
        CancelTicketItems
        BlockIdentifications
        UnblockIdentifications
        CheckOrderConsumptionStatus
        CheckOnlineStatus
        GetPermission
        GetPermissions
        BlockPermissions
        UnblockPermissions
        GetVersion
        GetContractorData
    End Enum

    ''' <summary>The kind of an audit-log entry.</summary>
    Public Enum ELogType
        Exception
    End Enum
End Module
