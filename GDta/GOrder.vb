''' <summary>An order of the DTA database ([Order]), as the order check (001) reads it.</summary>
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
End Class
