''' <summary>
''' A row of CCashState (GControlSale.MDB): a cash state as the administration checked it.
''' </summary>
Public Class GCCashState
    Public CompanyCode As New GBString
    Public InternalRef As New GBString
    Public UserCode As New GBString
    Public CashDeskCode As New GBString
    Public CashDeskModelCode As New GBString
    Public CreationDate As New GBDate
    Public PositionNumber As Short
    Public AccountingDate As New GBDate
    Public NumFirstTicket As Integer
    Public NumLastTicket As Integer
    Public Status As Short
    Public TurnOver As New GBDouble
    Public IsAjusted As New GBBoolean
    Public ControlState As Short
    Public Comment As New GBString
End Class
