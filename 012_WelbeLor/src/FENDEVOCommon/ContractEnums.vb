' The enumerations of the DTA contract's messages (v9_1) that the message classes use and that the
' repository lacks. Their lists of values are not in the repository: each holds the value 0, which
' the serializer writes for a member never set. Values are written by name.
Namespace FENDEVOCommon

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
    Public Enum BlockingReasonEnum
        Lost
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Enum PermissionStatusEnum
        Valid
        Used
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
    Public Enum PosTypeEnum
        Internet
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
    Public Enum UsageEnum
        Entry
    End Enum

End Namespace
