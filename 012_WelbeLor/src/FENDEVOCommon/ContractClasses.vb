' The classes of the DTA contract's messages (v9_1) that the message classes use and that the
' repository lacks. No file reads or sets a member of theirs, and their members are not in the
' repository: each is written with its XML namespace and its place in the type tree (OrderItem is
' the base of TicketOrderItem and PackageOrderItem). OrderItem holds the members that the DTA
' contractor service (025) reads of an order line.
Namespace FENDEVOCommon

    ''' <summary>Base of the order lines; a line read through this type is a TicketOrderItem or a PackageOrderItem, by xsi:type.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketOrderItem)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(PackageOrderItem)), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public MustInherit Class OrderItem
        ''' <summary>The reseller's id of the line, given back in its confirmation.</summary>
        Public Property Id As String
        ''' <summary>The catalog's product (ticket) and price list (price group) of the line.</summary>
        Public Property ProductId As String
        Public Property PriceListId As String
        Public Property Quantity As Integer = 1
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class Contact
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Class OrderStateHistory
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Class ValueInfo
    End Class

End Namespace
