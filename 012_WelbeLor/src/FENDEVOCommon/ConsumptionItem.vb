' Reports a permission status for one ticket item within a reservation, as a pair of string ids
' plus a status enum exchanged through XmlSerializer.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class ConsumptionItem

    ''' <summary>
    ''' Same id pair as ConsumptionIdentifier; null omits the element.
    ''' </summary>
    Private ticketItemIdField As String

    Private reservationIdField As String

    ''' <summary>
    ''' No Specified flag here, so the status is always written; a missing element leaves the enum's
    ''' zero value.
    ''' </summary>
    Private permissionField As PermissionStatusEnum

    Public Property TicketItemId() As String
        Get
            Return Me.ticketItemIdField
        End Get
        Set(ByVal value As String)
            Me.ticketItemIdField = value
        End Set
    End Property

    Public Property ReservationId() As String
        Get
            Return Me.reservationIdField
        End Get
        Set(ByVal value As String)
            Me.reservationIdField = value
        End Set
    End Property

    Public Property Permission() As PermissionStatusEnum
        Get
            Return Me.permissionField
        End Get
        Set(ByVal value As PermissionStatusEnum)
            Me.permissionField = value
        End Set
    End Property
End Class
End Namespace
