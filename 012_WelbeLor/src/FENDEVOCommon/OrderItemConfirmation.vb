' Confirms one order item with its reservation number, order item id, contact id and an OrderError
' for the outcome. As an AbstractOrderItemConfirmation it sits in an OrderConfirmation's list
' beside ticket confirmations.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class OrderItemConfirmation
    Inherits AbstractOrderItemConfirmation

    ''' <summary>
    ''' Has the same four members as TicketItemConfirmation, but only this type derives from
    ''' AbstractOrderItemConfirmation.
    ''' </summary>
    Private reservationNumberField As String

    Private orderItemIDField As String

    Private contactIDField As String

    ''' <summary>
    ''' Its SuccessfulFlag, ErrorCode and ErrorMessage describe the result; null omits the element,
    ''' and nothing here requires it.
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

    Public Property OrderItemID() As String
        Get
            Return Me.orderItemIDField
        End Get
        Set(ByVal value As String)
            Me.orderItemIDField = value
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
