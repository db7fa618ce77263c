' Ticket order item that adds an optional start of validity, a depot flag, a Value and the
' individual TicketItem entries to OrderItem. It can stand alone in an order or sit among a
' PackageOrderItem's sub-items, since both places are typed by OrderItem.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class TicketOrderItem
    Inherits OrderItem

    ''' <summary>
    ''' Written only when ValidFromSpecified is True; otherwise no element is sent, and a read
    ''' leaves Date.MinValue.
    ''' </summary>
    Private validFromField As Date

    Private validFromFieldSpecified As Boolean

    ''' <summary>
    ''' Always written, with no Specified flag.
    ''' </summary>
    Private isDepotTicketField As Boolean

    Private valueField As Value

    Private ticketItemsField() As TicketItem

    Public Property ValidFrom() As Date
        Get
            Return Me.validFromField
        End Get
        Set(ByVal value As Date)
            Me.validFromField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ValidFromSpecified() As Boolean
        Get
            Return Me.validFromFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.validFromFieldSpecified = value
        End Set
    End Property

    Public Property IsDepotTicket() As Boolean
        Get
            Return Me.isDepotTicketField
        End Get
        Set(ByVal value As Boolean)
            Me.isDepotTicketField = value
        End Set
    End Property

    ''' <summary>
    ''' Property, type and setter parameter share the name Value; inside the setter, the lowercase
    ''' name binds to the parameter, so the assignment stores the new object.
    ''' </summary>
    Public Property Value() As Value
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As Value)
            Me.valueField = value
        End Set
    End Property

    ''' <summary>
    ''' Null entries are skipped on write, and a null array omits the element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property TicketItems() As TicketItem()
        Get
            Return Me.ticketItemsField
        End Get
        Set(ByVal value As TicketItem())
            Me.ticketItemsField = value
        End Set
    End Property
End Class
End Namespace
