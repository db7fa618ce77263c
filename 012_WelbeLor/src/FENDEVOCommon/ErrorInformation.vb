' Base error record with a numeric code and a message. Identification, cancellation, permission
' and order errors extend it. Its XmlInclude list lets XmlSerializer accept those four subclasses
' wherever ErrorInformation is declared, marking each with xsi:type. A new subclass must join that
' list before it can be serialized through a base reference.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(IdentificationError)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(CancelationError)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(PermissionError)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(OrderError))> _
Public Class ErrorInformation

    ''' <summary>
    ''' An Integer with no Specified flag, so 0 is written even when never set.
    ''' </summary>
    Private errorCodeField As Integer

    Private errorMessageField As String

    Public Property ErrorCode() As Integer
        Get
            Return Me.errorCodeField
        End Get
        Set(ByVal value As Integer)
            Me.errorCodeField = value
        End Set
    End Property

    Public Property ErrorMessage() As String
        Get
            Return Me.errorMessageField
        End Get
        Set(ByVal value As String)
            Me.errorMessageField = value
        End Set
    End Property
End Class
End Namespace
