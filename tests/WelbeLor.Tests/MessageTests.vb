''' <summary>
''' Sends order messages through XmlManager and back, and checks that the derived classes held in
''' base-typed arrays or properties come back as themselves with their fields. RoundTrip builds the
''' manager from the static type T, asserts that both directions succeed, and casts the result. One
''' test covers an order confirmation whose items carry errors. The other covers an array of error
''' kinds and a package that nests a package in its own sub-items.
''' </summary>
Public Class MessageTests

    Private Shared Function RoundTrip(Of T)(ByVal value As T) As T
        ' The manager gets the declared type only, such as ErrorInformation() or PackageOrderItem,
        ' so the derived items inside must be recognized during serialization and not through T.
        Dim manager As New XmlManager(GetType(T))
        Dim xml As String = Nothing
        Assert.True(manager.serialize(value, xml))
        Dim back As Object = Nothing
        ' deserialize hands back an Object through ByRef; DirectCast throws if it is not a T.
        Assert.True(manager.deserialize(xml, back))
        Return DirectCast(back, T)
    End Function

    <Fact>
    Public Sub OrderConfirmationCarriesItsErrors()
        Dim confirmation As New OrderConfirmation() With {.OrderID = "O1", .OrderItemConfirmations = {
            New OrderItemConfirmation() With {.OrderItemID = "1", .OrderError = New OrderError() With {.ErrorCode = 3016, .ErrorMessage = "Unique key violation."}},
            New TicketOrderItemConfirmation() With {.TicketOrderItemID = "2", .TicketItemConfirmations = {
                New TicketItemConfirmation() With {.TicketItemID = "2.1", .OrderError = New OrderError() With {.SuccessfulFlag = True}}}}}}

        Dim back = RoundTrip(confirmation)

        Dim item = Assert.IsType(Of OrderItemConfirmation)(back.OrderItemConfirmations(0))
        Assert.Equal(3016, item.OrderError.ErrorCode)
        Assert.Equal("Unique key violation.", item.OrderError.ErrorMessage)
        ' SuccessfulFlag was never set on this error, so it comes back False.
        Assert.False(item.OrderError.SuccessfulFlag)
        Dim tickets = Assert.IsType(Of TicketOrderItemConfirmation)(back.OrderItemConfirmations(1))
        Assert.True(tickets.TicketItemConfirmations(0).OrderError.SuccessfulFlag)
    End Sub

    <Fact>
    Public Sub ErrorsAndOrderItemsKeepTheirKinds()
        Dim errors = RoundTrip(New ErrorInformation() {
            New CancelationError() With {.ItemId = "I1", .ErrorCode = 1},
            New PermissionError() With {.PermissionSerialNumber = "S1", .ErrorMessage = "blocked"},
            New IdentificationError() With {.Identification = New Identification()}})
        Assert.Equal("I1", Assert.IsType(Of CancelationError)(errors(0)).ItemId)
        Assert.Equal(1, errors(0).ErrorCode)
        Assert.Equal("blocked", Assert.IsType(Of PermissionError)(errors(1)).ErrorMessage)
        Assert.NotNull(Assert.IsType(Of IdentificationError)(errors(2)).Identification)

        ' The package holds a ticket item and another PackageOrderItem, so the type must read back
        ' nested inside itself.
        Dim package = RoundTrip(New PackageOrderItem() With {.PackageOrderSubItems = {
            New TicketOrderItem() With {.IsDepotTicket = True}, New PackageOrderItem()}})
        Assert.True(Assert.IsType(Of TicketOrderItem)(package.PackageOrderSubItems(0)).IsDepotTicket)
        Assert.IsType(Of PackageOrderItem)(package.PackageOrderSubItems(1))
    End Sub

End Class
