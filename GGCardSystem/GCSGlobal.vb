''' <summary>Entry point of the card-system library (its callers construct it only).</summary>
Public Class GCSGlobal
End Class

''' <summary>The card-system library's enums.</summary>
Public Module GDeclaration
    ''' <summary>The card system a card belongs to (CardSystemCode of BadgeHisto); none given by default.</summary>
    Public Enum ECardSystem
        GCardSystemNoSpecifed
    End Enum
End Module
