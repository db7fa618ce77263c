' Confirms one ticket with its reservation number, ticket item id, contact id and an OrderError
' for the outcome. OrderItemConfirmation has the same shape, but this type does not inherit
' AbstractOrderItemConfirmation. It therefore cannot go directly into OrderConfirmation's list and
' is held in TicketOrderItemConfirmation.TicketItemConfirmations.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class TicketItemConfirmation

    Private reservationNumberField As String

    Private ticketItemIDField As String

    Private contactIDField As String

    ''' <summary>
    ''' Each ticket carries its own OrderError, so outcomes can differ between tickets of the same
    ''' ticket order item.
    ''' </summary>
    Private orderErrorField As OrderError

    Public Property ReservationNumber() As String
        Get
            Return Me.reservationNumberField
        End Get
        Set(ByVal value As String)
            Me.reservationNumberField = value
        End Set
    End Property

    Public Property TicketItemID() As String
        Get
            Return Me.ticketItemIDField
        End Get
        Set(ByVal value As String)
            Me.ticketItemIDField = value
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

    Public Property OrderError() As OrderError
        Get
            Return Me.orderErrorField
        End Get
        Set(ByVal value As OrderError)
            Me.orderErrorField = value
        End Set
    End Property
End Class
End Namespace
