' Declares plain data classes that XmlSerializer maps to and from XML: tax rates, print masks with
' their text and bitmap items, ticket media, typed attribute definitions and time periods. Each
' property reads or writes one private backing field, and no member here validates, copies or
' computes anything. The abstract bases PrintMaskItem, BitmapPrintItem, TextPrintItem,
' AttributeType and TimePeriod list their concrete subclasses with XmlInclude, so the serializer
' writes and reads an instance's real subclass as an xsi:type on the base element. Optional
' value-type elements are paired with XmlIgnore'd ...Specified flags that decide whether the value
' is written at all. Option Strict On forces explicit, checked conversions into the Byte, Integer,
' Long and ULong properties.
Option Strict On

Imports System.Xml.Serialization


Namespace GDTACommon
''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code"), _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TaxRateItem
    Inherits Object

    ''' <summary>
    ''' Decimal, so a rate such as 19.5 is stored exactly rather than as a binary fraction. It is
    ''' zero until set, and any sign or size is accepted.
    ''' </summary>
    Private taxRatePercentageField As Decimal

    ''' <summary>
    ''' With the parameterless constructor this stays at Date.MinValue until assigned. It has no
    ''' Specified flag, so that default is still written on serialization.
    ''' </summary>
    Private validFromField As Date

    ''' <summary>
    ''' Stays Nothing when the two-argument constructor is used. A Nothing string is not written as
    ''' an element.
    ''' </summary>
    Private fiscalIdField As String

    '''<remarks/>
    Public Property TaxRatePercentage() As Decimal
        Get
            ' The class carries DebuggerStepThrough, so step-into passes over these one-line
            ' accessors.
            Return Me.taxRatePercentageField
        End Get
        Set(ByVal value As Decimal)
            Me.taxRatePercentageField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
    Public Property ValidFrom() As Date
        Get
            Return Me.validFromField
        End Get
        Set(ByVal value As Date)
            ' The full Date, including the time of day, is stored. Because the property is mapped
            ' with DataType "date", only the calendar day is written: a value at 14:30 reads back
            ' at midnight of the same day.
            Me.validFromField = value
        End Set
    End Property

    '''<remarks/>
    Public Property FiscalId() As String
        Get
            Return Me.fiscalIdField
        End Get
        Set(ByVal value As String)
            Me.fiscalIdField = value
        End Set
    End Property

    ''' <summary>
    ''' The parameters share their names with the properties, so the Me. qualifier is what makes
    ''' these assignments reach the properties. Without it, ValidFrom = ValidFrom would assign the
    ''' parameter to itself and leave the field at its default.
    ''' </summary>
    Public Sub New(ValidFrom As Date, TaxRatePercentage As Decimal)
        Me.ValidFrom = ValidFrom
        Me.TaxRatePercentage = TaxRatePercentage
    End Sub

    ''' <summary>
    ''' XmlSerializer needs a public parameterless constructor to create instances while reading.
    ''' Declaring the two-argument constructor removes the implicit one, so deleting this makes
    ''' creating a serializer for this type fail.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub
End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class PrintMask
    Inherits Object

    ''' <summary>
    ''' Free-form identifier; nothing here checks uniqueness across masks.
    ''' </summary>
    Private idField As String

    ''' <summary>
    ''' Array of localized names. The property's XmlArrayItem places each item element in a
    ''' namespace different from this class's own XmlType namespace, while the wrapping Name element
    ''' stays in the class namespace. A Nothing array writes no wrapper; an empty array writes an
    ''' empty wrapper.
    ''' </summary>
    Private nameField() As LocalizedText

    ''' <summary>
    ''' Plain string; nothing in this class looks it up or resolves it to another PrintMask.
    ''' </summary>
    Private basePrintMaskField As String

    Private descriptionField() As LocalizedText

    ''' <summary>
    ''' Zero by default and always written, since there is no Specified flag; the class states no
    ''' unit.
    ''' </summary>
    Private widthField As Decimal

    ''' <summary>
    ''' Same handling as Width; the two are independent and nothing keeps them positive.
    ''' </summary>
    Private heightField As Decimal

    ''' <summary>
    ''' Stored as given with no check against any list of printer kinds.
    ''' </summary>
    Private printerTypeField As String

    ''' <summary>
    ''' Elements are typed as the abstract PrintMaskItem, so every entry must be a TextPrintMaskItem
    ''' or BitmapPrintMaskItem instance. Each is written as a PrintMaskItem element carrying its
    ''' xsi:type, and array order is preserved.
    ''' </summary>
    Private printMaskItemsField() As PrintMaskItem

    '''<remarks/>
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            ' Returns the stored array itself, so changing an element through the result changes
            ' this mask.
            Return Me.nameField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property BasePrintMask() As String
        Get
            Return Me.basePrintMaskField
        End Get
        Set(ByVal value As String)
            Me.basePrintMaskField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Width() As Decimal
        Get
            Return Me.widthField
        End Get
        Set(ByVal value As Decimal)
            Me.widthField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Height() As Decimal
        Get
            Return Me.heightField
        End Get
        Set(ByVal value As Decimal)
            Me.heightField = value
        End Set
    End Property

    '''<remarks/>
    Public Property PrinterType() As String
        Get
            Return Me.printerTypeField
        End Get
        Set(ByVal value As String)
            Me.printerTypeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property PrintMaskItems() As PrintMaskItem()
        Get
            ' IsNullable:=False means items are never written as xsi:nil elements.
            Return Me.printMaskItemsField
        End Get
        Set(ByVal value() As PrintMaskItem)
            Me.printMaskItemsField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TextPrintMaskItem)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BitmapPrintMaskItem))> _
Public MustInherit Class PrintMaskItem
    Inherits Object

    ''' <summary>
    ''' Reference to a Coordinates object; Nothing until set, and then no Location element is
    ''' written.
    ''' </summary>
    Private locationField As Coordinates

    ''' <summary>
    ''' Reuses Coordinates for the extent, so X and Y here hold the width and height of the item,
    ''' not a second point.
    ''' </summary>
    Private sizeField As Coordinates

    ''' <summary>
    ''' Zero by default and always written; the unit is not stated by the class.
    ''' </summary>
    Private angleField As Decimal

    ''' <summary>
    ''' Nothing means no Frame element is written. An assigned Frame is shared by reference with
    ''' whatever else holds it.
    ''' </summary>
    Private frameField As Frame

    ''' <summary>
    ''' Defaults to the enum's zero value. Unlike TextPrintItem.Condition it has no Specified flag,
    ''' so it is written even when never assigned.
    ''' </summary>
    Private usageField As PrintMaskUsageEnum

    '''<remarks/>
    Public Property Location() As Coordinates
        Get
            Return Me.locationField
        End Get
        Set(ByVal value As Coordinates)
            Me.locationField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Size() As Coordinates
        Get
            Return Me.sizeField
        End Get
        Set(ByVal value As Coordinates)
            Me.sizeField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Angle() As Decimal
        Get
            Return Me.angleField
        End Get
        Set(ByVal value As Decimal)
            Me.angleField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Frame() As Frame
        Get
            Return Me.frameField
        End Get
        Set(ByVal value As Frame)
            Me.frameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Usage() As PrintMaskUsageEnum
        Get
            Return Me.usageField
        End Get
        Set(ByVal value As PrintMaskUsageEnum)
            Me.usageField = value
        End Set
    End Property

    ''' <summary>
    ''' The class is MustInherit, so this runs only when a subclass is constructed. The implicit
    ''' constructors of TextPrintMaskItem and BitmapPrintMaskItem chain to it.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class Coordinates
    Inherits Object

    ''' <summary>
    ''' Both coordinates default to zero and are always written, so an unset point serializes the
    ''' same as an explicit (0, 0).
    ''' </summary>
    Private xField As Decimal

    Private yField As Decimal

    '''<remarks/>
    Public Property X() As Decimal
        Get
            Return Me.xField
        End Get
        Set(ByVal value As Decimal)
            ' Any Decimal is accepted, including negatives; no clipping to a mask's Width or
            ' Height happens here.
            Me.xField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Y() As Decimal
        Get
            Return Me.yField
        End Get
        Set(ByVal value As Decimal)
            Me.yField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class Frame
    Inherits Object

    ''' <summary>
    ''' The only member of Frame. Nothing omits the FrameColor element while still writing the Frame
    ''' element.
    ''' </summary>
    Private frameColorField As Color

    '''<remarks/>
    Public Property FrameColor() As Color
        Get
            Return Me.frameColorField
        End Get
        Set(ByVal value As Color)
            Me.frameColorField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class Color
    Inherits Object

    ''' <summary>
    ''' Each channel is a Byte, so only 0 to 255 fits. Under Option Strict, an Integer such as 300
    ''' must go through CByte, which throws OverflowException, so computed channel values need
    ''' clamping before assignment.
    ''' </summary>
    Private rField As Byte

    Private gField As Byte

    ''' <summary>
    ''' Pure red, for example, is R = 255, G = 0, B = 0. There is no alpha channel.
    ''' </summary>
    Private bField As Byte

    '''<remarks/>
    Public Property R() As Byte
        Get
            Return Me.rField
        End Get
        Set(ByVal value As Byte)
            ' Color is a class, so assigning one instance to both a Frame and a TextPrintMaskItem
            ' shares it, and a later change to R shows up in both places.
            Me.rField = value
        End Set
    End Property

    '''<remarks/>
    Public Property G() As Byte
        Get
            Return Me.gField
        End Get
        Set(ByVal value As Byte)
            Me.gField = value
        End Set
    End Property

    '''<remarks/>
    Public Property B() As Byte
        Get
            Return Me.bField
        End Get
        Set(ByVal value As Byte)
            Me.bField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class BitmapPrintMaskItem
    Inherits PrintMaskItem

    ''' <summary>
    ''' Holds one abstract BitmapPrintItem. Whether it is a placeholder, a fixed bitmap or an
    ''' attribute name is decided by the instance's runtime type, which is written as xsi:type
    ''' through the XmlInclude list on BitmapPrintItem.
    ''' </summary>
    Private bitmapPrintItemField As BitmapPrintItem

    '''<remarks/>
    Public Property BitmapPrintItem() As BitmapPrintItem
        Get
            Return Me.bitmapPrintItemField
        End Get
        Set(ByVal value As BitmapPrintItem)
            Me.bitmapPrintItemField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BitmapPrintItemPlaceHolder)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BitmapPrintItemFixBitmap)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BitmapPrintItemAttributeName))> _
Public MustInherit Class BitmapPrintItem
    Inherits Object

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class BitmapPrintItemAttributeName
    Inherits BitmapPrintItem

    ''' <summary>
    ''' Plain string key, stored unchecked; it has no link to the same-named property on
    ''' TextPrintItemAttributeName beyond sharing the pattern.
    ''' </summary>
    Private attributeKeyField As String

    '''<remarks/>
    Public Property AttributeKey() As String
        Get
            Return Me.attributeKeyField
        End Get
        Set(ByVal value As String)
            Me.attributeKeyField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class BitmapPrintItemPlaceHolder
    Inherits BitmapPrintItem

    ''' <summary>
    ''' Defaults to the enum's zero value and is always written, so an unassigned placeholder still
    ''' serializes as that value.
    ''' </summary>
    Private placeHolderField As BitmapPlaceHolderEnum

    '''<remarks/>
    Public Property PlaceHolder() As BitmapPlaceHolderEnum
        Get
            Return Me.placeHolderField
        End Get
        Set(ByVal value As BitmapPlaceHolderEnum)
            Me.placeHolderField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class BitmapPrintItemFixBitmap
    Inherits BitmapPrintItem

    ''' <summary>
    ''' Reference to an Image; Nothing omits the Bitmap element.
    ''' </summary>
    Private bitmapField As Image

    '''<remarks/>
    Public Property Bitmap() As Image
        Get
            Return Me.bitmapField
        End Get
        Set(ByVal value As Image)
            Me.bitmapField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TextPrintMaskItem
    Inherits PrintMaskItem

    ''' <summary>
    ''' Each entry must be a concrete TextPrintItem subclass: attribute name, placeholder or fixed
    ''' text. Entries keep their array order through serialization.
    ''' </summary>
    Private textPrintItemsField() As TextPrintItem

    ''' <summary>
    ''' Nothing omits the Font element.
    ''' </summary>
    Private fontField As Font

    ''' <summary>
    ''' A Color reference separate from the inherited Frame's color, though both may point to the
    ''' same instance if assigned that way.
    ''' </summary>
    Private textColorField As Color

    ''' <summary>
    ''' Defaults to the enum's zero value and is always written.
    ''' </summary>
    Private alignmentField As StringAlignmentEnum

    ''' <summary>
    ''' Same type as Alignment but stored independently; setting one never changes the other.
    ''' </summary>
    Private lineAlignmentField As StringAlignmentEnum

    ''' <summary>
    ''' Each flag is written as its own StringFormatFlag element rather than being combined into one
    ''' bit value. Duplicates are kept as given, and Nothing omits the wrapper element.
    ''' </summary>
    Private stringFormatFlagsField() As StringFormatFlagEnum

    ''' <summary>
    ''' Independent of the inherited Size; nothing here keeps the two consistent.
    ''' </summary>
    Private heightField As Decimal

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property TextPrintItems() As TextPrintItem()
        Get
            Return Me.textPrintItemsField
        End Get
        Set(ByVal value() As TextPrintItem)
            Me.textPrintItemsField = value
        End Set
    End Property
    ''' <remarks/>
    Public Property Font() As Font
        Get
            Return Me.fontField
        End Get
        Set(ByVal value As Font)
            Me.fontField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TextColor() As Color
        Get
            Return Me.textColorField
        End Get
        Set(ByVal value As Color)
            Me.textColorField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Alignment() As StringAlignmentEnum
        Get
            Return Me.alignmentField
        End Get
        Set(ByVal value As StringAlignmentEnum)
            Me.alignmentField = value
        End Set
    End Property

    '''<remarks/>
    Public Property LineAlignment() As StringAlignmentEnum
        Get
            Return Me.lineAlignmentField
        End Get
        Set(ByVal value As StringAlignmentEnum)
            Me.lineAlignmentField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("StringFormatFlag", IsNullable:=False)> _
    Public Property StringFormatFlags() As StringFormatFlagEnum()
        Get
            Return Me.stringFormatFlagsField
        End Get
        Set(ByVal value() As StringFormatFlagEnum)
            Me.stringFormatFlagsField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Height() As Decimal
        Get
            Return Me.heightField
        End Get
        Set(ByVal value As Decimal)
            Me.heightField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TextPrintItemAttributeName)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TextPrintItemPlaceHolder)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TextPrintItemFixText))> _
Public MustInherit Class TextPrintItem
    Inherits Object

    ''' <summary>
    ''' Stored as given; nothing in this class applies it or checks its syntax.
    ''' </summary>
    Private formatStringField As String

    ''' <summary>
    ''' Defaults to the enum's zero value. Whether it is written depends on conditionFieldSpecified,
    ''' not on this value.
    ''' </summary>
    Private conditionField As TextPrintItemConditionEnum

    ''' <summary>
    ''' False by default, so a Condition set without this flag is dropped on serialization.
    ''' </summary>
    Private conditionFieldSpecified As Boolean

    '''<remarks/>
    Public Property FormatString() As String
        Get
            Return Me.formatStringField
        End Get
        Set(ByVal value As String)
            Me.formatStringField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Condition() As TextPrintItemConditionEnum
        Get
            Return Me.conditionField
        End Get
        Set(ByVal value As TextPrintItemConditionEnum)
            Me.conditionField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property ConditionSpecified() As Boolean
        Get
            ' XmlSerializer pairs this flag with Condition: when False, no Condition element is
            ' written; when reading, it is set True only if the element was present. For example,
            ' setting Condition alone and round-tripping yields the enum's zero value with
            ' ConditionSpecified False.
            Return Me.conditionFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            ' Set this to True whenever Condition should be emitted, including when Condition
            ' holds the zero value.
            Me.conditionFieldSpecified = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TextPrintItemAttributeName
    Inherits TextPrintItem

    ''' <summary>
    ''' Plain string key with no lookup or validation here.
    ''' </summary>
    Private attributeKeyField As String

    '''<remarks/>
    Public Property AttributeKey() As String
        Get
            Return Me.attributeKeyField
        End Get
        Set(ByVal value As String)
            Me.attributeKeyField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TextPrintItemPlaceHolder
    Inherits TextPrintItem

    ''' <summary>
    ''' Defaults to the enum's zero value and is always written.
    ''' </summary>
    Private placeHolderField As TextPlaceHolderEnum

    '''<remarks/>
    Public Property PlaceHolder() As TextPlaceHolderEnum
        Get
            Return Me.placeHolderField
        End Get
        Set(ByVal value As TextPlaceHolderEnum)
            Me.placeHolderField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TextPrintItemFixText
    Inherits TextPrintItem

    ''' <summary>
    ''' Stored text is passed through unchanged; an empty string is written as an empty element,
    ''' while Nothing writes no element.
    ''' </summary>
    Private textField As String

    '''<remarks/>
    Public Property Text() As String
        Get
            Return Me.textField
        End Get
        Set(ByVal value As String)
            Me.textField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class Font
    Inherits Object

    ''' <summary>
    ''' Plain string; nothing here checks that it names an available font.
    ''' </summary>
    Private nameField As String

    ''' <summary>
    ''' Zero by default and always written; the measuring unit is held separately in unitField.
    ''' </summary>
    Private sizeField As Decimal

    ''' <summary>
    ''' Each style is written as its own FontStyle element, so several styles are expressed as
    ''' several items rather than combined bits.
    ''' </summary>
    Private styleField() As FontStyleEnum

    ''' <summary>
    ''' Defaults to the enum's zero value and is always written.
    ''' </summary>
    Private unitField As GraphicsUnitEnum

    '''<remarks/>
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Size() As Decimal
        Get
            Return Me.sizeField
        End Get
        Set(ByVal value As Decimal)
            Me.sizeField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("FontStyle", IsNullable:=False)> _
    Public Property Style() As FontStyleEnum()
        Get
            Return Me.styleField
        End Get
        Set(ByVal value() As FontStyleEnum)
            Me.styleField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Unit() As GraphicsUnitEnum
        Get
            Return Me.unitField
        End Get
        Set(ByVal value As GraphicsUnitEnum)
            Me.unitField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
Public Class TicketMedia
    Inherits Object

    ''' <summary>
    ''' Free-form identifier, stored unchecked.
    ''' </summary>
    Private idField As String

    ''' <summary>
    ''' Like PrintMask.Name, the items are placed in a namespace different from this class's own,
    ''' set by the property's XmlArrayItem.
    ''' </summary>
    Private nameField() As LocalizedText

    Private descriptionField() As LocalizedText

    ''' <summary>
    ''' Stored as given; no length limit is applied here.
    ''' </summary>
    Private abbreviationField As String

    ''' <summary>
    ''' Defaults to the enum's zero value and is always written.
    ''' </summary>
    Private ticketMediaTypeField As TicketMediaTypeEnum

    ''' <summary>
    ''' Decimal with no range check; zero when unset.
    ''' </summary>
    Private printIntensityField As Decimal

    ''' <summary>
    ''' Always written, so False appears explicitly in the XML rather than being omitted.
    ''' </summary>
    Private erasableField As Boolean

    Private fanFoldField As Boolean

    Private symmetricBarcodeField As Boolean

    ''' <summary>
    ''' Stored independently of erasableField: a non-erasable medium still carries and serializes
    ''' this value.
    ''' </summary>
    Private eraseIntensityField As Decimal

    ''' <summary>
    ''' Also independent of erasableField, and always written with the enum's zero value as its
    ''' default.
    ''' </summary>
    Private eraseModeField As TicketEraseModeEnum

    '''<remarks/>
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Abbreviation() As String
        Get
            Return Me.abbreviationField
        End Get
        Set(ByVal value As String)
            Me.abbreviationField = value
        End Set
    End Property

    '''<remarks/>
    Public Property TicketMediaType() As TicketMediaTypeEnum
        Get
            Return Me.ticketMediaTypeField
        End Get
        Set(ByVal value As TicketMediaTypeEnum)
            Me.ticketMediaTypeField = value
        End Set
    End Property

    '''<remarks/>
    Public Property PrintIntensity() As Decimal
        Get
            Return Me.printIntensityField
        End Get
        Set(ByVal value As Decimal)
            Me.printIntensityField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Erasable() As Boolean
        Get
            Return Me.erasableField
        End Get
        Set(ByVal value As Boolean)
            Me.erasableField = value
        End Set
    End Property

    '''<remarks/>
    Public Property FanFold() As Boolean
        Get
            Return Me.fanFoldField
        End Get
        Set(ByVal value As Boolean)
            Me.fanFoldField = value
        End Set
    End Property

    '''<remarks/>
    Public Property SymmetricBarcode() As Boolean
        Get
            Return Me.symmetricBarcodeField
        End Get
        Set(ByVal value As Boolean)
            Me.symmetricBarcodeField = value
        End Set
    End Property

    '''<remarks/>
    Public Property EraseIntensity() As Decimal
        Get
            Return Me.eraseIntensityField
        End Get
        Set(ByVal value As Decimal)
            Me.eraseIntensityField = value
        End Set
    End Property

    '''<remarks/>
    Public Property EraseMode() As TicketEraseModeEnum
        Get
            Return Me.eraseModeField
        End Get
        Set(ByVal value As TicketEraseModeEnum)
            Me.eraseModeField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(StringAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(ImageAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BooleanAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(DecimalAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(BinaryAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(DateAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(IntAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(UnsignedLongAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(DateTimeAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(EnumAttributeType)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(LongAttributeType))> _
Public MustInherit Class AttributeType
    Inherits Object

    ''' <summary>
    ''' Shared by all eleven subclasses in the XmlInclude list. Five of them (Binary, DateTime,
    ''' Date, Image, Boolean) add no members, so their concrete type alone, written as xsi:type,
    ''' tells them apart.
    ''' </summary>
    Private idField As String

    ''' <summary>
    ''' Stored as given; nothing here checks it for uniqueness or format.
    ''' </summary>
    Private tagField As String

    ''' <summary>
    ''' This class already lives in the namespace that the catalog classes name on their
    ''' XmlArrayItem, so no namespace override is needed here.
    ''' </summary>
    Private nameField() As LocalizedText

    Private descriptionField() As LocalizedText

    '''<remarks/>
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Tag() As String
        Get
            Return Me.tagField
        End Get
        Set(ByVal value As String)
            Me.tagField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.descriptionField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class EnumAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' Array of allowed entries. Nothing here prevents two items with the same Value or an empty
    ''' list.
    ''' </summary>
    Private enumAttributeItemsField() As EnumAttributeItem

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property EnumAttributeItems() As EnumAttributeItem()
        Get
            Return Me.enumAttributeItemsField
        End Get
        Set(ByVal value() As EnumAttributeItem)
            Me.enumAttributeItemsField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class EnumAttributeItem
    Inherits Object

    ''' <summary>
    ''' Localized display names for one allowed entry; Nothing omits the wrapper.
    ''' </summary>
    Private nameField() As LocalizedText

    ''' <summary>
    ''' An AttributeValue reference; Nothing omits the element.
    ''' </summary>
    Private valueField As AttributeValue

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    Public Property Value() As AttributeValue
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As AttributeValue)
            Me.valueField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class UnsignedLongAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' Unsigned 64-bit, so it cannot hold a negative bound. Under Option Strict, a Long must go
    ''' through CULng, which throws OverflowException for values below zero.
    ''' </summary>
    Private minIncludedField As ULong

    ''' <summary>
    ''' Controls whether MinIncluded is written. With MinIncluded = 0 and this flag False, no
    ''' element appears, so a reader cannot tell a zero bound from no bound.
    ''' </summary>
    Private minIncludedFieldSpecified As Boolean

    ''' <summary>
    ''' Stored independently of minIncludedField; any ordering between the two bounds is left to the
    ''' code that reads them.
    ''' </summary>
    Private maxIncludedField As ULong

    ''' <summary>
    ''' Same pattern as the minimum: False by default, which drops MaxIncluded on write.
    ''' </summary>
    Private maxIncludedFieldSpecified As Boolean

    '''<remarks/>
    Public Property MinIncluded() As ULong
        Get
            Return Me.minIncludedField
        End Get
        Set(ByVal value As ULong)
            Me.minIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinIncludedSpecified() As Boolean
        Get
            ' Set True by the serializer only when the MinIncluded element is present in the
            ' input.
            Return Me.minIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minIncludedFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property MaxIncluded() As ULong
        Get
            Return Me.maxIncludedField
        End Get
        Set(ByVal value As ULong)
            Me.maxIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxIncludedSpecified() As Boolean
        Get
            Return Me.maxIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxIncludedFieldSpecified = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class LongAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' Signed 64-bit bound. Otherwise it follows the same Specified pattern as
    ''' UnsignedLongAttributeType.
    ''' </summary>
    Private minIncludedField As Long

    Private minIncludedFieldSpecified As Boolean

    ''' <summary>
    ''' Stored separately from the minimum; a maximum below the minimum is accepted here.
    ''' </summary>
    Private maxIncludedField As Long

    Private maxIncludedFieldSpecified As Boolean

    '''<remarks/>
    Public Property MinIncluded() As Long
        Get
            Return Me.minIncludedField
        End Get
        Set(ByVal value As Long)
            Me.minIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinIncludedSpecified() As Boolean
        Get
            ' True after reading only if the element was present; after construction it stays
            ' False until set.
            Return Me.minIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minIncludedFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property MaxIncluded() As Long
        Get
            Return Me.maxIncludedField
        End Get
        Set(ByVal value As Long)
            Me.maxIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxIncludedSpecified() As Boolean
        Get
            Return Me.maxIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxIncludedFieldSpecified = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class BinaryAttributeType
    Inherits AttributeType

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class DateTimeAttributeType
    Inherits AttributeType

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class DateAttributeType
    Inherits AttributeType

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class StringAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' Kept as a string; nothing here compiles or tests the pattern, so an invalid expression is
    ''' only found by code that uses it.
    ''' </summary>
    Private regularExpressionField As String

    '''<remarks/>
    Public Property RegularExpression() As String
        Get
            Return Me.regularExpressionField
        End Get
        Set(ByVal value As String)
            Me.regularExpressionField = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class ImageAttributeType
    Inherits AttributeType

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class BooleanAttributeType
    Inherits AttributeType

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class DecimalAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' Decimal bound with its own Specified flag; a value like 0.01 keeps its exact decimal digits.
    ''' </summary>
    Private minIncludedField As Decimal

    Private minIncludedFieldSpecified As Boolean

    ''' <summary>
    ''' Independent of the minimum; nothing here orders the two bounds.
    ''' </summary>
    Private maxIncludedField As Decimal

    Private maxIncludedFieldSpecified As Boolean

    '''<remarks/>
    Public Property MinIncluded() As Decimal
        Get
            Return Me.minIncludedField
        End Get
        Set(ByVal value As Decimal)
            Me.minIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinIncludedSpecified() As Boolean
        Get
            Return Me.minIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minIncludedFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property MaxIncluded() As Decimal
        Get
            Return Me.maxIncludedField
        End Get
        Set(ByVal value As Decimal)
            Me.maxIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxIncludedSpecified() As Boolean
        Get
            Return Me.maxIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxIncludedFieldSpecified = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
Public Class IntAttributeType
    Inherits AttributeType

    ''' <summary>
    ''' 32-bit signed, so bounds lie between -2147483648 and 2147483647. A larger number in the
    ''' input cannot be read into this field.
    ''' </summary>
    Private minIncludedField As Integer

    Private minIncludedFieldSpecified As Boolean

    Private maxIncludedField As Integer

    ''' <summary>
    ''' False by default; set it True alongside MaxIncluded for the bound to be written.
    ''' </summary>
    Private maxIncludedFieldSpecified As Boolean

    '''<remarks/>
    Public Property MinIncluded() As Integer
        Get
            Return Me.minIncludedField
        End Get
        Set(ByVal value As Integer)
            Me.minIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MinIncludedSpecified() As Boolean
        Get
            Return Me.minIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.minIncludedFieldSpecified = value
        End Set
    End Property

    '''<remarks/>
    Public Property MaxIncluded() As Integer
        Get
            Return Me.maxIncludedField
        End Get
        Set(ByVal value As Integer)
            Me.maxIncludedField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()> _
    Public Property MaxIncludedSpecified() As Boolean
        Get
            Return Me.maxIncludedFieldSpecified
        End Get
        Set(ByVal value As Boolean)
            Me.maxIncludedFieldSpecified = value
        End Set
    End Property

End Class

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
   System.SerializableAttribute(), _
   System.Diagnostics.DebuggerStepThroughAttribute(), _
   System.ComponentModel.DesignerCategoryAttribute("code"), _
   System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(AndTimePeriodNode)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TimePeriodSeriesBase)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(DailyTimePeriodSeries)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(MonthlyTimePeriodSeries)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(YearlyTimePeriodSeries)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(WeekdayTimePeriodSeries)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(TimeRange)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(NotTimePeriodNode)), _
   System.Xml.Serialization.XmlIncludeAttribute(GetType(OrTimePeriodNode))> _
Public MustInherit Class TimePeriod
    Inherits Object

    ''' <summary>
    ''' Shared by the nine derived types named in the XmlInclude list, which the serializer resolves
    ''' by xsi:type when reading a TimePeriod element.
    ''' </summary>
    Private idField As String

    ''' <summary>
    ''' Localized names in this class's own namespace; Nothing omits the wrapper element.
    ''' </summary>
    Private nameField() As LocalizedText

    Private descriptionField() As LocalizedText

    ''' <summary>
    ''' Plain string; nothing in this class groups periods or resolves the id.
    ''' </summary>
    Private groupIdField As String

    '''<remarks/>
    Public Property Id() As String
        Get
            Return Me.idField
        End Get
        Set(ByVal value As String)
            Me.idField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Name() As LocalizedText()
        Get
            Return Me.nameField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.nameField = value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
    Public Property Description() As LocalizedText()
        Get
            Return Me.descriptionField
        End Get
        Set(ByVal value() As LocalizedText)
            Me.descriptionField = value
        End Set
    End Property

    '''<remarks/>
    Public Property GroupId() As String
        Get
            Return Me.groupIdField
        End Get
        Set(ByVal value As String)
            Me.groupIdField = value
        End Set
    End Property

End Class

End Namespace
