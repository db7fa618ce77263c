' Groups the cancellation of a ticket order item. It holds the ticket order item id, a list of
' TicketIdentifier entries, a cancellation price, a seller, and the ids of the cancelling ticket
' order item and order. It parallels ItemIdentifier, but moves the reservation number and
' cancellation date into each TicketIdentifier.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
Public Class TicketItemIdentifier

    Private ticketOrderItemIDField As String

    ''' <summary>
    ''' Entries are written as elements named TicketIdentifier; null entries are skipped, and a null
    ''' array omits the element.
    ''' </summary>
    Private ticketItemsField() As TicketIdentifier

    ''' <summary>
    ''' One price and one seller cover the whole list; there is no per-ticket price.
    ''' </summary>
    Private cancelationPriceField As Money

    Private sellerField As Seller

    ''' <summary>
    ''' Plain strings; nothing here checks them against TicketOrderItemID.
    ''' </summary>
    Private cancelTicketOrderItemIDField As String

    Private cancelOrderIDField As String

    Public Property TicketOrderItemID() As String
        Get
            Return Me.ticketOrderItemIDField
        End Get
        Set(ByVal value As String)
            Me.ticketOrderItemIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property TicketItems() As TicketIdentifier()
        Get
            Return Me.ticketItemsField
        End Get
        Set(ByVal value As TicketIdentifier())
            Me.ticketItemsField = value
        End Set
    End Property

    Public Property CancelationPrice() As Money
        Get
            Return Me.cancelationPriceField
        End Get
        Set(ByVal value As Money)
            Me.cancelationPriceField = value
        End Set
    End Property

    Public Property Seller() As Seller
        Get
            Return Me.sellerField
        End Get
        Set(ByVal value As Seller)
            Me.sellerField = value
        End Set
    End Property

    Public Property CancelTicketOrderItemID() As String
        Get
            Return Me.cancelTicketOrderItemIDField
        End Get
        Set(ByVal value As String)
            Me.cancelTicketOrderItemIDField = value
        End Set
    End Property

    Public Property CancelOrderID() As String
        Get
            Return Me.cancelOrderIDField
        End Get
        Set(ByVal value As String)
            Me.cancelOrderIDField = value
        End Set
    End Property
End Class
End Namespace
