' Extends the inherited error code and message with the item id and reservation number the error
' concerns; ErrorInformation's XmlInclude list lets an ErrorInformation reference carry it.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class CancelationError
    Inherits ErrorInformation

    ''' <summary>
    ''' Both strings are optional in the XML, and a null one leaves its element out.
    ''' </summary>
    Private itemIdField As String

    Private reservationNumberField As String

    Public Property ItemId() As String
        Get
            Return Me.itemIdField
        End Get
        Set(ByVal value As String)
            Me.itemIdField = value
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
End Class
End Namespace
