' Error record that attaches the Identification it concerns to the inherited code and message, and
' travels as an ErrorInformation subtype through that base's XmlInclude list.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class IdentificationError
    Inherits ErrorInformation

    ''' <summary>
    ''' Null omits the element, leaving only the bare code and message.
    ''' </summary>
    Private identificationField As Identification

    Public Property Identification() As Identification
        Get
            Return Me.identificationField
        End Get
        Set(ByVal value As Identification)
            Me.identificationField = value
        End Set
    End Property
End Class
End Namespace
