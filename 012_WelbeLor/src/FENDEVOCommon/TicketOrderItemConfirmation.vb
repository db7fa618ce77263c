' Confirms a whole ticket order item with its id, a contact id and a list of
' TicketItemConfirmation entries, each carrying its own OrderError. As an
' AbstractOrderItemConfirmation it sits in OrderConfirmation's list and is told apart from
' OrderItemConfirmation by xsi:type.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class TicketOrderItemConfirmation
    Inherits AbstractOrderItemConfirmation

    Private ticketOrderItemIDField As String

    Private contactIDField As String

    ''' <summary>
    ''' This level has no OrderError of its own, so outcomes exist only inside the nested entries;
    ''' null entries are skipped on write.
    ''' </summary>
    Private ticketItemConfirmationsField() As TicketItemConfirmation

    Public Property TicketOrderItemID() As String
        Get
            Return Me.ticketOrderItemIDField
        End Get
        Set(ByVal value As String)
            Me.ticketOrderItemIDField = value
        End Set
    End Property

    Public Property ContactID() As String
        Get
            Return Me.contactIDField
        End Get
        Set(ByVal value As String)
            Me.contactIDField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property TicketItemConfirmations() As TicketItemConfirmation()
        Get
            Return Me.ticketItemConfirmationsField
        End Get
        Set(ByVal value As TicketItemConfirmation())
            Me.ticketItemConfirmationsField = value
        End Set
    End Property
End Class
End Namespace
