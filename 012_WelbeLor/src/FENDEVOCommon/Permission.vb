' Describes one permission by serial number, validity window, expiry date, localized places of
' validity, validity category and a used flag. It also holds lists of history entries and value
' info. HistoryList is typed by the abstract HistoryEntry, so access and sales entries share one
' array and are told apart by xsi:type on read. The type only stores data: it checks neither the
' order of the dates nor that IsUsed agrees with the history.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
Public Class Permission

    Private serialNumberField As String

    ''' <summary>
    ''' ValidFrom, ValidTo and ExpiryDate have no Specified flags, so all three are always written,
    ''' with Date.MinValue for any that were never set.
    ''' </summary>
    Private validFromField As Date

    Private validToField As Date

    Private expiryDateField As Date

    ''' <summary>
    ''' LocalizedText items go in the common namespace, as in AccessHistoryEntry's location lists; a
    ''' null list omits the element, and an empty one writes an empty element.
    ''' </summary>
    Private validInLocationNameField() As LocalizedText

    Private validInLocationDescriptionField() As LocalizedText

    Private validityCategoryIdField As String

    ''' <summary>
    ''' Always written; an absent element reads back as False.
    ''' </summary>
    Private isUsedField As Boolean

    Private historyListField() As HistoryEntry

    Private valueInfoListField() As ValueInfo

    Public Property SerialNumber() As String
        Get
            Return Me.serialNumberField
        End Get
        Set(ByVal value As String)
            Me.serialNumberField = value
        End Set
    End Property

    Public Property ValidFrom() As Date
        Get
            Return Me.validFromField
        End Get
        Set(ByVal value As Date)
            Me.validFromField = value
        End Set
    End Property

    Public Property ValidTo() As Date
        Get
            Return Me.validToField
        End Get
        Set(ByVal value As Date)
            Me.validToField = value
        End Set
    End Property

    Public Property ExpiryDate() As Date
        Get
            Return Me.expiryDateField
        End Get
        Set(ByVal value As Date)
            Me.expiryDateField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ValidInLocationName() As LocalizedText()
        Get
            Return Me.validInLocationNameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.validInLocationNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property ValidInLocationDescription() As LocalizedText()
        Get
            Return Me.validInLocationDescriptionField
        End Get
        Set(ByVal value As LocalizedText())
            Me.validInLocationDescriptionField = value
        End Set
    End Property

    Public Property ValidityCategoryId() As String
        Get
            Return Me.validityCategoryIdField
        End Get
        Set(ByVal value As String)
            Me.validityCategoryIdField = value
        End Set
    End Property

    Public Property IsUsed() As Boolean
        Get
            Return Me.isUsedField
        End Get
        Set(ByVal value As Boolean)
            Me.isUsedField = value
        End Set
    End Property

    ''' <summary>
    ''' Entries are written as elements named HistoryEntry, each with an xsi:type for its concrete
    ''' subclass; null entries are skipped.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property HistoryList() As HistoryEntry()
        Get
            Return Me.historyListField
        End Get
        Set(ByVal value As HistoryEntry())
            Me.historyListField = value
        End Set
    End Property

    ''' <summary>
    ''' Null entries are skipped on write, and a null array omits the element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property ValueInfoList() As ValueInfo()
        Get
            Return Me.valueInfoListField
        End Get
        Set(ByVal value As ValueInfo())
            Me.valueInfoListField = value
        End Set
    End Property
End Class
End Namespace
