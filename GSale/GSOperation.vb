''' <summary>
''' One sale operation at a cash desk, as the customer layer reads it (GDallaBex.LastOperation,
''' the miles a sale gives in GMileHisto): its reference, date, cash state, ticket and transaction.
''' </summary>
Public Class GSOperation
    Public InternalRef As Double
    Public OperationDate As New GBasic.GBDate
    Public SCashState_InternalRef As New GBasic.GBString
    Public TicketLabel As New GBasic.GBString
    Public TransactionCode As Integer
End Class
