' Holds one reservation as plain public fields: partner and contract codes, order and product
' identifiers, the serial number, the validity window and the ticket code usage. ToString gives a
' readable summary, falling back to the order item ID when no ticket code usage is set.
Imports GBasic.GTicketCodeUsage
Imports GKDLibCS

Class Reservation
    Public Partner_CompanyCode As String
    Public Partner_Code As String
    Public Contract_CompanyCode As String
    Public Contract_Code As String
    Public OrderItemID As String
    Public ProductId As String
    Public PriceCategoryID As String
    Public PermissionSerialNumber As String
    Public IsDepotTicket As Boolean
    Public ValidityStartDate As DateTime
    Public ValidityEndDate As DateTime
    Public TicketCodeUsage As GBasic.GTicketCodeUsage
    Public strSkipass As String = ""
    'Temp
    Public CustomerSDRef As Integer
    Public ValiditySDRef As Integer
    Public IssuerControlId As Integer
    Public DomainNumber As Integer

    Public Overrides Function ToString() As String
        If TicketCodeUsage IsNot Nothing Then
            Return String.Format("{0} {1} IsDepot:{2} StartDate:{3:d} EndDate:{4:d}", PermissionSerialNumber, TicketCodeUsage, IsDepotTicket, ValidityStartDate, ValidityEndDate)
        Else
            Return OrderItemID
        End If
    End Function


    ''' <summary>
    ''' Depot tickets count as valid at any time; others are valid once the start date is before the
    ''' given time, and the end date is not checked here.
    ''' </summary>
    Public Function IsValidNow(ByVal dateHour As DateTime) As Boolean
        Return IsDepotTicket Or ValidityStartDate < dateHour
    End Function
End Class
