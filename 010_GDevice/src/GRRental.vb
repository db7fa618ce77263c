''' <summary>Rental information written to or read from an RFID card (IPrinterRental); the files set none of it.</summary>
Public Class GRRental
End Class
