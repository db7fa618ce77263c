' Holds one access event in a permission's history. It adds a release counter, a passage counter,
' the left and entered locations as localized texts, and a points change to the inherited id,
' usage time and usage. XmlSerializer reads and writes it. The XmlInclude on HistoryEntry lets it
' sit in a HistoryEntry array. Two of the counters are optional, and each has a Specified flag
' that decides whether its value is written at all.
Imports System.Xml.Serialization
Imports WelbeLor.FENDEVOCommon

Namespace FENDEVOCommon
''' <summary>
''' The entry's own elements go in the permission namespace, while the LocalizedText items of the
''' four location lists use the common namespace set on each list.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/permission")> _
Public Class AccessHistoryEntry
    Inherits HistoryEntry

    ''' <summary>
    ''' Written only when ReleaseCounterSpecified is True; after a read, a 0 with the flag False
    ''' means the element was absent, not a counted zero.
    ''' </summary>
    Private releaseCounterField As ULong

    Private releaseCounterFieldSpecified As Boolean

    ''' <summary>
    ''' Has no Specified flag, so it is always written, and a missing element reads back as 0.
    ''' </summary>
    Private passageCounterField As ULong

    ''' <summary>
    ''' A null array leaves the element out on write, while an empty array still writes an empty
    ''' wrapper element.
    ''' </summary>
    Private leftLocationNameField() As LocalizedText

    Private leftLocationDescriptionField() As LocalizedText

    Private enteredLocationNameField() As LocalizedText

    Private enteredLocationDescriptionField() As LocalizedText

    ''' <summary>
    ''' Same rule as the release counter: unless ChangedPointsSpecified is True, even a nonzero
    ''' value is dropped on write.
    ''' </summary>
    Private changedPointsField As ULong

    Private changedPointsFieldSpecified As Boolean

    Public Property ReleaseCounter() As ULong
        Get
            Return Me.releaseCounterField
        End Get
        Set(ByVal value As ULong)
            Me.releaseCounterField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ReleaseCounterSpecified() As Boolean
        Get
            Return Me.releaseCounterFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.releaseCounterFieldSpecified = value
        End Set
    End Property

    Public Property PassageCounter() As ULong
        Get
            Return Me.passageCounterField
        End Get
        Set(ByVal value As ULong)
            Me.passageCounterField = value
        End Set
    End Property

    ''' <summary>
    ''' IsNullable False means a null entry inside the array is skipped on write instead of being
    ''' written as a nil element.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property LeftLocationName() As LocalizedText()
        Get
            Return Me.leftLocationNameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.leftLocationNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property LeftLocationDescription() As LocalizedText()
        Get
            Return Me.leftLocationDescriptionField
        End Get
        Set(ByVal value As LocalizedText())
            Me.leftLocationDescriptionField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property EnteredLocationName() As LocalizedText()
        Get
            Return Me.enteredLocationNameField
        End Get
        Set(ByVal value As LocalizedText())
            Me.enteredLocationNameField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property EnteredLocationDescription() As LocalizedText()
        Get
            Return Me.enteredLocationDescriptionField
        End Get
        Set(ByVal value As LocalizedText())
            Me.enteredLocationDescriptionField = value
        End Set
    End Property

    Public Property ChangedPoints() As ULong
        Get
            Return Me.changedPointsField
        End Get
        Set(ByVal value As ULong)
            Me.changedPointsField = value
        End Set
    End Property

    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML; the serializer checks it on write and sets
    ''' it True when it reads a ChangedPoints element.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ChangedPointsSpecified() As Boolean
        Get
            Return Me.changedPointsFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.changedPointsFieldSpecified = value
        End Set
    End Property
End Class
End Namespace
