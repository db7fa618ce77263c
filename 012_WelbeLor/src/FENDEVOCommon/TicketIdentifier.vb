' Identifies one ticket by ticket item id, reservation number and cancellation date, as an entry
' in TicketItemIdentifier's TicketItems list.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
Public Class TicketIdentifier

    ''' <summary>
    ''' Null strings are left out of the XML.
    ''' </summary>
    Private ticketItemIDField As String

    Private reservationNumberField As String

    ''' <summary>
    ''' No Specified flag, so the date is always written, as Date.MinValue if never set, like
    ''' ItemIdentifier.CancellationDate.
    ''' </summary>
    Private cancellationDateField As Date

    Public Property TicketItemID() As String
        Get
            Return Me.ticketItemIDField
        End Get
        Set(ByVal value As String)
            Me.ticketItemIDField = value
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

    Public Property CancellationDate() As Date
        Get
            Return Me.cancellationDateField
        End Get
        Set(ByVal value As Date)
            Me.cancellationDateField = value
        End Set
    End Property
End Class
End Namespace
