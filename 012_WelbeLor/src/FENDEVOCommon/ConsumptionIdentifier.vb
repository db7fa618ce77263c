' Names one consumption by ticket item id, reservation id and permission serial number; it holds
' no logic, and XmlSerializer writes each string as a child element, leaving out any that are
' null.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class ConsumptionIdentifier

    ''' <summary>
    ''' Shares the first two ids with ConsumptionItem, but carries a permission serial number where
    ''' that type carries a permission status.
    ''' </summary>
    Private ticketItemIdField As String

    Private reservationIdField As String

    Private permissionSerialNumberField As String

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

    Public Property PermissionSerialNumber() As String
        Get
            Return Me.permissionSerialNumberField
        End Get
        Set(ByVal value As String)
            Me.permissionSerialNumberField = value
        End Set
    End Property
End Class
End Namespace
