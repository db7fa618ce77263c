' Error record naming the permission serial number it concerns, alongside the inherited code and
' message; ErrorInformation's XmlInclude list lets it travel as that base type.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class PermissionError
    Inherits ErrorInformation

    ''' <summary>
    ''' A plain string; no lookup against a Permission happens here.
    ''' </summary>
    Private permissionSerialNumberField As String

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
