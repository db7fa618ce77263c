' Describes the cancellation of one order item. It carries five string ids, a quantity, a
' cancellation price, a seller and a cancellation date. It only holds data and validates nothing.
' None of its fields has a Specified flag, so Quantity and CancellationDate are always written.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
Public Class ItemIdentifier

    ''' <summary>
    ''' The code sets no link between the five string ids and does not check that any of them is
    ''' non-null.
    ''' </summary>
    Private orderItemIDField As String

    Private cancelOrderItemIDField As String

    Private cancelOrderIDField As String

    Private reservationNumberField As String

    ''' <summary>
    ''' A ULong, so a negative quantity cannot be stored; an unset quantity is written as 0.
    ''' </summary>
    Private quantityField As ULong

    ''' <summary>
    ''' Money and Seller are references, and a null one drops its element.
    ''' </summary>
    Private cancelationPriceField As Money

    Private sellerField As Seller

    ''' <summary>
    ''' Always written; an unset date goes out as Date.MinValue, since no Specified flag can
    ''' suppress it.
    ''' </summary>
    Private cancellationDateField As Date

    ''' <summary>
    ''' A plain string; nothing here resolves it against CancelOrderItemID.
    ''' </summary>
    Private cancelOrderItemIDRefField As String

    Public Property OrderItemID() As String
        Get
            Return Me.orderItemIDField
        End Get
        Set(ByVal value As String)
            Me.orderItemIDField = value
        End Set
    End Property

    Public Property CancelOrderItemID() As String
        Get
            Return Me.cancelOrderItemIDField
        End Get
        Set(ByVal value As String)
            Me.cancelOrderItemIDField = value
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

    Public Property ReservationNumber() As String
        Get
            Return Me.reservationNumberField
        End Get
        Set(ByVal value As String)
            Me.reservationNumberField = value
        End Set
    End Property

    Public Property Quantity() As ULong
        Get
            Return Me.quantityField
        End Get
        Set(ByVal value As ULong)
            Me.quantityField = value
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

    Public Property CancellationDate() As Date
        Get
            Return Me.cancellationDateField
        End Get
        Set(ByVal value As Date)
            Me.cancellationDateField = value
        End Set
    End Property

    Public Property CancelOrderItemIDRef() As String
        Get
            Return Me.cancelOrderItemIDRefField
        End Get
        Set(ByVal value As String)
            Me.cancelOrderItemIDRefField = value
        End Set
    End Property
End Class
End Namespace
