''' <summary>
''' The printer can read name permissions
''' </summary>
Public Interface IPrinterReadPermission

    ''' <summary>
    ''' These calls return Boolean, not the GDeclaration.ERequestStatus that the other printer
    ''' interfaces return.
    ''' </summary>
    Function GetSerialNumber(Request As GRequest) As Boolean

    Function ReadPermission(Request As GRequest) As Boolean

    Function EjectCard(Request As GRequest) As Boolean

End Interface
