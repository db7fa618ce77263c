''' <summary>
''' The printer can evacuate the RFID card into its internal ReCycle box
''' </summary>
Public Interface IPrinterRecycle

    ''' <summary>
    ''' Returns a request status rather than Boolean, unlike the read-permission calls.
    ''' </summary>
    Function Recycle(Request As GRequest) As GDeclaration.ERequestStatus

End Interface
