' Abstract base of permission history records, holding an id, a usage time and a usage kind. Its
' XmlInclude list lets a HistoryEntry array such as Permission.HistoryList hold both
' AccessHistoryEntry and SalesHistoryEntry, each written with an xsi:type naming its subclass.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission"), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(AccessHistoryEntry)), _
 System.Xml.Serialization.XmlIncludeAttribute(GetType(SalesHistoryEntry))> _
Public MustInherit Class HistoryEntry

    Private idField As String

    ''' <summary>
    ''' UsageTime and Usage have no Specified flags, so both are always written, as Date.MinValue
    ''' and the enum's zero value when never set.
    ''' </summary>
    Private usageTimeField As Date

    Private usageField As UsageEnum

    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    Public Property UsageTime() As Date
        Get
            Return Me.usageTimeField
        End Get
        Set(ByVal value As Date)
            Me.usageTimeField = value
        End Set
    End Property

    Public Property Usage() As UsageEnum
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As UsageEnum)
            Me.usageField = value
        End Set
    End Property
End Class
End Namespace
