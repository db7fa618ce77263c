' Abstract base for the per-item entries of an order confirmation; its two XmlInclude entries let
' XmlSerializer read and write either OrderItemConfirmation or TicketOrderItemConfirmation through
' a base-typed reference, marking the concrete type with xsi:type.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales"), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(OrderItemConfirmation)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketOrderItemConfirmation))> _
Public MustInherit Class AbstractOrderItemConfirmation

End Class
End Namespace
