' Carries a request to block one identification. It records the reason, a start date, and whether
' card pull-in or barrier closing applies at check-in and check-out. Every value except the
' identification is a value type paired with its own Specified flag, so the caller decides field
' by field whether it appears in the XML. Setting a value without setting its flag leaves the
' written document unchanged.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractormessages")> _
Public Class BlockIdentificationCallItem

    ''' <summary>
    ''' A reference type, so null leaves the element out without needing a flag.
    ''' </summary>
    Private identificationField As Identification

    ''' <summary>
    ''' When the element is missing and the flag is False, this keeps the enum's zero value, which
    ''' says nothing about the reason.
    ''' </summary>
    Private blockingReasonField As BlockingReasonEnum

    Private blockingReasonFieldSpecified As Boolean

    ''' <summary>
    ''' Date.MinValue remains when the element is absent, so check BlockingStartDateSpecified before
    ''' using the date.
    ''' </summary>
    Private blockingStartDateField As Date

    Private blockingStartDateFieldSpecified As Boolean

    ''' <summary>
    ''' Each check-in and check-out option has its own Specified switch: False with the flag set is
    ''' an explicit no, while an unset flag means the element is not sent at all.
    ''' </summary>
    Private pullCardInAtCheckInField As Boolean

    Private pullCardInAtCheckInFieldSpecified As Boolean

    Private pullCardInAtCheckOutField As Boolean

    Private pullCardInAtCheckOutFieldSpecified As Boolean

    ''' <summary>
    ''' Same paired pattern as the card pull-in options; nothing here ties the barrier options to
    ''' the pull-in ones.
    ''' </summary>
    Private closeBarrierAtCheckInField As Boolean

    Private closeBarrierAtCheckInFieldSpecified As Boolean

    Private closeBarrierAtCheckOutField As Boolean

    Private closeBarrierAtCheckOutFieldSpecified As Boolean

    Public Property Identification() As Identification
        Get
            Return Me.identificationField
        End Get
        Set(ByVal value As Identification)
            Me.identificationField = value
        End Set
    End Property

    Public Property BlockingReason() As BlockingReasonEnum
        Get
            Return Me.blockingReasonField
        End Get
        Set(ByVal value As BlockingReasonEnum)
            Me.blockingReasonField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps this out of the XML; the serializer sets it True on read when BlockingReason
    ''' is present and checks it on write.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property BlockingReasonSpecified() As Boolean
        Get
            Return Me.blockingReasonFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.blockingReasonFieldSpecified = value
        End Set
    End Property

    Public Property BlockingStartDate() As Date
        Get
            Return Me.blockingStartDateField
        End Get
        Set(ByVal value As Date)
            Me.blockingStartDateField = value
        End Set
    End Property

    ''' <summary>
    ''' Must be set True along with BlockingStartDate for the date to be sent.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property BlockingStartDateSpecified() As Boolean
        Get
            Return Me.blockingStartDateFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.blockingStartDateFieldSpecified = value
        End Set
    End Property

    Public Property PullCardInAtCheckIn() As Boolean
        Get
            Return Me.pullCardInAtCheckInField
        End Get
        Set(ByVal value As Boolean)
            Me.pullCardInAtCheckInField = value
        End Set
    End Property

    ''' <summary>
    ''' Independent of the check-out flag; setting one Specified flag does not set the other.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property PullCardInAtCheckInSpecified() As Boolean
        Get
            Return Me.pullCardInAtCheckInFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.pullCardInAtCheckInFieldSpecified = value
        End Set
    End Property

    Public Property PullCardInAtCheckOut() As Boolean
        Get
            Return Me.pullCardInAtCheckOutField
        End Get
        Set(ByVal value As Boolean)
            Me.pullCardInAtCheckOutField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property PullCardInAtCheckOutSpecified() As Boolean
        Get
            Return Me.pullCardInAtCheckOutFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.pullCardInAtCheckOutFieldSpecified = value
        End Set
    End Property

    Public Property CloseBarrierAtCheckIn() As Boolean
        Get
            Return Me.closeBarrierAtCheckInField
        End Get
        Set(ByVal value As Boolean)
            Me.closeBarrierAtCheckInField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CloseBarrierAtCheckInSpecified() As Boolean
        Get
            Return Me.closeBarrierAtCheckInFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.closeBarrierAtCheckInFieldSpecified = value
        End Set
    End Property

    Public Property CloseBarrierAtCheckOut() As Boolean
        Get
            Return Me.closeBarrierAtCheckOutField
        End Get
        Set(ByVal value As Boolean)
            Me.closeBarrierAtCheckOutField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property CloseBarrierAtCheckOutSpecified() As Boolean
        Get
            Return Me.closeBarrierAtCheckOutFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.closeBarrierAtCheckOutFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
