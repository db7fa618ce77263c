' Describes one ticket within a TicketOrderItem. It holds an id, the identifications tied to it,
' the IsBookingWithoutDatacarrier flag and a permission serial number, plus a contact, attributes
' and order state histories. The type has no logic and does not relate IsBookingWithoutDatacarrier
' to whether Identifications is empty.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class TicketItem

    Private idField As String

    ''' <summary>
    ''' Items go in the common namespace; a null array omits the element, and null entries are
    ''' skipped.
    ''' </summary>
    Private identificationsField() As Identification

    ''' <summary>
    ''' Always written; an absent element reads back as False.
    ''' </summary>
    Private isBookingWithoutDatacarrierField As Boolean

    Private permissionSerialNumberField As String

    ''' <summary>
    ''' A single Contact; null omits the element.
    ''' </summary>
    Private contactField As Contact

    ''' <summary>
    ''' Attribute items also use the common namespace, so they are read and written in the same
    ''' namespace as the identifications.
    ''' </summary>
    Private attributesField() As Attribute

    ''' <summary>
    ''' These items stay in this type's own namespace, unlike the two lists above; null entries are
    ''' skipped.
    ''' </summary>
    Private orderStateHistoriesField() As OrderStateHistory

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Identifications() As Identification()
        Get
            Return Me.identificationsField
        End Get
        Set(ByVal value As Identification())
            Me.identificationsField = value
        End Set
    End Property

    Public Property IsBookingWithoutDatacarrier() As Boolean
        Get
            Return Me.isBookingWithoutDatacarrierField
        End Get
        Set(ByVal value As Boolean)
            Me.isBookingWithoutDatacarrierField = value
        End Set
    End Property

    Public Property PermissionSerialNumber() As String
        Get
            Return Me.permissionSerialNumberField
        End Get
        Set(ByVal value As String)
            Me.permissionSerialNumberField = value
        End Set
    End Property

    Public Property Contact() As Contact
        Get
            Return Me.contactField
        End Get
        Set(ByVal value As Contact)
            Me.contactField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Attributes() As Attribute()
        Get
            Return Me.attributesField
        End Get
        Set(ByVal value As Attribute())
            Me.attributesField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property OrderStateHistories() As OrderStateHistory()
        Get
            Return Me.orderStateHistoriesField
        End Get
        Set(ByVal value As OrderStateHistory())
            Me.orderStateHistoriesField = value
        End Set
    End Property
End Class
End Namespace
