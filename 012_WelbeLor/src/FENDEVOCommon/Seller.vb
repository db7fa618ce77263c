' Identifies a seller by ticket seller id, ticket seller name, point of sale name and an optional
' point-of-sale type. ItemIdentifier and TicketItemIdentifier each hold one as their Seller.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class Seller

    ''' <summary>
    ''' Each of the three strings is omitted when null.
    ''' </summary>
    Private ticketSellerIDField As String

    Private ticketSellerNameField As String

    Private pointOfSaleNameField As String

    ''' <summary>
    ''' Written only when PosTypeSpecified is True; after a read, a False flag means the type was
    ''' absent, and the field's enum zero value then carries no meaning.
    ''' </summary>
    Private posTypeField As PosTypeEnum

    Private posTypeFieldSpecified As Boolean

    Public Property TicketSellerID() As String
        Get
            Return Me.ticketSellerIDField
        End Get
        Set(ByVal value As String)
            Me.ticketSellerIDField = value
        End Set
    End Property

    Public Property TicketSellerName() As String
        Get
            Return Me.ticketSellerNameField
        End Get
        Set(ByVal value As String)
            Me.ticketSellerNameField = value
        End Set
    End Property

    Public Property PointOfSaleName() As String
        Get
            Return Me.pointOfSaleNameField
        End Get
        Set(ByVal value As String)
            Me.pointOfSaleNameField = value
        End Set
    End Property

    Public Property PosType() As PosTypeEnum
        Get
            Return Me.posTypeField
        End Get
        Set(ByVal value As PosTypeEnum)
            Me.posTypeField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag out of the XML; the serializer sets it True when it reads a PosType
    ''' element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property PosTypeSpecified() As Boolean
        Get
            Return Me.posTypeFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.posTypeFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
