''' <summary>
''' The printer can read/write rental information from/to the RFID card
''' </summary>
Public Interface IPrinterRental

  ''' <summary>
  ''' Write and read take the same GRequest type and each return a request status.
  ''' </summary>
  Function RentalWrite(Request As GRequest) As GDeclaration.ERequestStatus
  Function RentalRead(Request As GRequest) As GDeclaration.ERequestStatus

End Interface
