''' <summary>
''' Plain holder for a ticket's codes, units, usage, label, unit price, tax rate and quantity.
''' </summary>
Public Class LinkTicketInfo
    Public CompanyCode As String
    Public Code As String
    Public MinUnit As Short
    Public Usage As Short
    Public Label As String
    Public UnitPrice As Double
    Public TaxRate As Double
    Public Quantity As Integer
End Class
