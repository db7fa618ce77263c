''' <summary>The sales library's enums.</summary>
Public Module GDeclaration
    ''' <summary>Kind of a sale operation (OperationType of a client's sale and payment operations).</summary>
    Public Enum EOperation
        EOPaiementClient
    End Enum
End Module
