' Top-level confirmation of an order, holding its order id, a transaction contact id and a list of
' per-item confirmations. The list is typed by the abstract base, so it can mix
' OrderItemConfirmation and TicketOrderItemConfirmation entries, which the serializer tells apart
' by xsi:type.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class OrderConfirmation

    Private orderItemConfirmationsField() As AbstractOrderItemConfirmation

    Private orderIDField As String

    Private transactionContactIDField As String

    ''' <summary>
    ''' Every entry is written as an element named OrderItemConfirmation, whatever its concrete
    ''' type, so the xsi:type attribute alone marks ticket entries; null entries are skipped on
    ''' write.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("OrderItemConfirmation", IsNullable:=False)> _
    Public Property OrderItemConfirmations() As AbstractOrderItemConfirmation()
        Get
            Return Me.orderItemConfirmationsField
        End Get
        Set(ByVal value As AbstractOrderItemConfirmation())
            Me.orderItemConfirmationsField = value
        End Set
    End Property

    Public Property OrderID() As String
        Get
            Return Me.orderIDField
        End Get
        Set(ByVal value As String)
            Me.orderIDField = value
        End Set
    End Property

    Public Property TransactionContactID() As String
        Get
            Return Me.transactionContactIDField
        End Get
        Set(ByVal value As String)
            Me.transactionContactIDField = value
        End Set
    End Property
End Class
End Namespace
