' Order-specific error that adds a success flag to the inherited code and message.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/sales")> _
Public Class OrderError
    Inherits ErrorInformation

    ''' <summary>
    ''' Always written, including False; nothing here ties the flag to ErrorCode or ErrorMessage.
    ''' </summary>
    Private successfulFlagField As Boolean

    Public Property SuccessfulFlag() As Boolean
        Get
            Return Me.successfulFlagField
        End Get
        Set(ByVal value As Boolean)
            Me.successfulFlagField = value
        End Set
    End Property
End Class
End Namespace
