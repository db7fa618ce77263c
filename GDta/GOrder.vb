''' <summary>An order of the DTA database ([Order]), as the order check (001) reads it and the DTA contractor service (025) books it.</summary>
Public Class GOrder
    Public InternalRef As New GBDouble
    Public Partner_CompanyCode As New GBString
    Public Partner_Code As New GBString
    Public Contract_CompanyCode As New GBString
    Public Contract_Code As New GBString
    Public Contact_CompanyCode As New GBString
    Public Contact_ContactID As New GBString
    Public TicketSellerID As New GBString
    Public TicketSellerName As New GBString
    Public OrderDate As New GBDate
    ''' <summary>When the order was taken into the accounts; NULL until then.</summary>
    Public AccountingDate As New GBDate
    Public InsertDate As New GBDate
    Public PaymentTransactionCode As New GBString
    Public VoucherNumber As New GBString
    Public OrderID As New GBString
    Public CanceledOrderId As New GBString
    ''' <summary>The reference the web gave the customer: ExternalRef of the order in DallaBex.</summary>
    Public ConfirmationNumber As New GBString
    Public DeliveryMode As Integer

    ''' <summary>Adds the order to [Order]; False when the query fails.</summary>
    Public Function AddNew() As Boolean
        Dim rs As GMDBResultSet = Nothing
        Dim count As Integer
        Return GGDta.ExecuteQueryWithParameters("INSERT INTO [Order] (InternalRef, Partner_CompanyCode, Partner_Code, Contract_CompanyCode, Contract_Code, TicketSellerID, TicketSellerName, OrderDate, InsertDate, OrderID, ConfirmationNumber, DeliveryMode) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, @p6, @p7, @p8, @p9, @p10, @p11)", rs, count,
            InternalRef.Value, Partner_CompanyCode.Value, Partner_Code.Value, Contract_CompanyCode.Value, Contract_Code.Value, TicketSellerID.Value, TicketSellerName.Value, OrderDate.Value, InsertDate.Value, OrderID.Value, ConfirmationNumber.Value, DeliveryMode)
    End Function
End Class
