' The messages of the DTA contractor service (025) that the repository lacks: written from the
' service's web methods and the back ends that fill and read them, with only those members.
Namespace FENDEVOCommon

    ''' <summary>The reseller (partner) a session is opened for, as GetContractorData gives it.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class Contractor
        Public Property ContractorId As String
        ''' <summary>The cash desk and contract its orders are sold under.</summary>
        Public Property CashDeskCode As String
        Public Property ContractCode As String
    End Class

    ''' <summary>An order of the reseller: its id and its lines (TicketOrderItem or PackageOrderItem, by xsi:type).</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderInformation
        Public Property OrderID As String
        <System.Xml.Serialization.XmlArrayItemAttribute("OrderItem", IsNullable:=False)> _
        Public Property OrderItems As OrderItem()
    End Class

    ''' <summary>Request to block one permission, by its serial number.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Class BlockPermissionCallItem
        Public Property PermissionSerialNumber As String
    End Class

    ''' <summary>The version of the service.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class Version
        Public Property Number As String
    End Class

End Namespace
