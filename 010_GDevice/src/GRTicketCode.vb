''' <summary>A ticket (permission) that a print request codes on the card.</summary>
Public Class GRTicketCode
    Public TicketCode As String = ""
    Public PermissionUPID As String = ""
    Public PermissionSerialNumber As String = ""
    Public DomainNumber As Integer
End Class

''' <summary>Typed collection of GRTicketCode; adds no members of its own.</summary>
Public Class GCollectionGRTicketCode
    Inherits GBasic.GGenericCollection(Of GRTicketCode)

End Class
