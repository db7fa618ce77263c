' Pairs an access location id with an online flag for XML exchange; neither value has checks or a
' Specified flag.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
Public Class AccessLocationItem

    ''' <summary>
    ''' A null id leaves the element out on write.
    ''' </summary>
    Private accessLoccationIdField As String

    ''' <summary>
    ''' Always written; an absent element reads back as False, which cannot be told apart from an
    ''' explicit false.
    ''' </summary>
    Private systemOnlineFlagField As Boolean

    Public Property AccessLoccationId() As String
        Get
            Return Me.accessLoccationIdField
        End Get
        Set(ByVal value As String)
            Me.accessLoccationIdField = value
        End Set
    End Property

    Public Property SystemOnlineFlag() As Boolean
        Get
            Return Me.systemOnlineFlagField
        End Get
        Set(ByVal value As Boolean)
            Me.systemOnlineFlagField = value
        End Set
    End Property
End Class
End Namespace
