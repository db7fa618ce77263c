''' <summary>The sales library's enums.</summary>
Public Module GDeclaration
    ''' <summary>Kind of a sale operation (OperationType of a client's sale and payment operations).</summary>
    Public Enum EOperation
        EOPaiementClient
        ESDRECShopTrade
        OPBonuschange
        Sale
        Payment
        Transaction
    End Enum

    ''' <summary>Bits of a cash state's Status: its state is not known; it was transmitted to the master.</summary>
    Public Enum EStatus
        eStatusSCashStateUnknown = 1
        eStatusSCashStateTransmit = 2
    End Enum
End Module
