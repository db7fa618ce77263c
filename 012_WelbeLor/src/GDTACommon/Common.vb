' Defines plain data classes for products, price lists, price maps, images, money and tax rates,
' laid out for XmlSerializer. Each private field is exposed by a property that only stores and
' returns it. Attributes on the types and properties decide element names, XML namespaces, array
' wrapping, and which derived types may appear. The product types form a chain: MerchandizeProduct
' inherits Product, TicketProduct and PackageProduct inherit MerchandizeProduct, and
' ValidationProduct inherits TicketProduct. Constructors seed the defaults that the serializer
' relies on. Optional numbers and dates are paired with Specified flags, which callers must set
' for the value to be written.
Option Explicit On
Option Strict On
Imports System
Imports System.ComponentModel

Namespace GDTACommon
    ''' <summary>
    ''' Attributwert, der ein Bild ist. 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class ImageAttributeValue
        Inherits AttributeValue

        ''' <summary>
        ''' The only member ImageAttributeValue adds to AttributeValue. When written with
        ''' XmlSerializer it becomes a Value element carrying the Image's own child elements. A
        ''' Nothing reference is left out of the output rather than written as an empty element.
        ''' </summary>
        Private valueField As Image

        Public Property Value() As Image
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Image)
                ' Stores the reference it is given, so later changes a caller makes to that Image
                ' object are visible through this attribute value as well.
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Bild 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Image

        ''' <summary>
        ''' A value type with neither a Specified flag nor a DefaultValue, so it is always
        ''' serialized. An Image that never had it set writes the enum member whose underlying value
        ''' is 0.
        ''' </summary>
        Private imageTypeField As ImageTypeEnum

        ''' <summary>
        ''' Height, Width and Length are ULong, so negative sizes cannot be stored. A property set
        ''' from a negative Long or Integer throws OverflowException at the conversion. Like
        ''' ImageType, each is always written, as 0 when unset.
        ''' </summary>
        Private heightField As ULong

        Private widthField As ULong

        ''' <summary>
        ''' Kept independently of Data: nothing in this class reads Data.Length into it. For
        ''' example, an Image given a 3-byte Data array but no Length still serializes Length as 0.
        ''' </summary>
        Private lengthField As ULong

        Private dataField As Byte()

        Public Property ImageType() As ImageTypeEnum
            Get
                Return Me.imageTypeField
            End Get
            Set(ByVal value As ImageTypeEnum)
                Me.imageTypeField = value
            End Set
        End Property

        Public Property Height() As ULong
            Get
                Return Me.heightField
            End Get
            Set(ByVal value As ULong)
                Me.heightField = value
            End Set
        End Property

        Public Property Width() As ULong
            Get
                Return Me.widthField
            End Get
            Set(ByVal value As ULong)
                Me.widthField = value
            End Set
        End Property

        Public Property Length() As ULong
            Get
                Return Me.lengthField
            End Get
            Set(ByVal value As ULong)
                Me.lengthField = value
            End Set
        End Property

        ''' <summary>
        ''' DataType base64Binary makes the serializer write the bytes as Base64 text, four
        ''' characters for every three bytes, padded at the end. For example, 3 bytes become 4
        ''' characters and 10 bytes become 16. A Nothing array produces no Data element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property Data() As Byte()
            Get
                Return Me.dataField
            End Get
            Set(ByVal value As Byte())
                ' Keeps the caller's array instance rather than a copy, so editing that array
                ' afterwards changes what this Image will serialize.
                Me.dataField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Zuordnung Preiskategorie zu Preisliste 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PriceMap

        ''' <summary>
        ''' Together with PriceCategoryId, this identifies the category pair that the map applies
        ''' to. Both are stored as given, so Nothing and empty strings are accepted and are not
        ''' checked against any catalog.
        ''' </summary>
        Private consumerCategoryIdField As String

        Private priceCategoryIdField As String

        ''' <summary>
        ''' Holds every price list this category pair maps to; PriceListId below decides how the ids
        ''' appear in XML.
        ''' </summary>
        Private priceListIdField() As String

        ''' <summary>
        ''' Always serialized because it has no Specified flag. A PriceMap whose Mode was never set
        ''' writes the enum member with value 0.
        ''' </summary>
        Private modeField As CalculationModeEnum

        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlElement on an array flattens it: each id becomes its own PriceListId element directly
        ''' inside the PriceMap element, with no wrapper. For example, two ids give two sibling
        ''' PriceListId elements, and an empty or Nothing array gives none. On reading, all of those
        ''' siblings are gathered back into this one array.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PriceListId")> _
        Public Property PriceListId() As String()
            Get
                Return Me.priceListIdField
            End Get
            Set(ByVal value() As String)
                Me.priceListIdField = value
            End Set
        End Property

        Public Property Mode() As CalculationModeEnum
            Get
                Return Me.modeField
            End Get
            Set(ByVal value As CalculationModeEnum)
                Me.modeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' XmlInclude lists the three derived product types. A member declared as MerchandizeProduct
    ''' can then hold a TicketProduct, ValidationProduct or PackageProduct and be written with an
    ''' xsi:type naming the real type. Without these entries, XmlSerializer raises
    ''' InvalidOperationException when it meets an undeclared subtype.
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketProduct)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ValidationProduct)), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(PackageProduct))> _
    Public Class MerchandizeProduct
        Inherits Product

        ''' <summary>
        ''' A plain Boolean with no DefaultValue, so it is written as false or true on every product
        ''' of this type and its subclasses.
        ''' </summary>
        Private contactRequiredField As Boolean

        ''' <summary>
        ''' Optional reference to the bounds for a variable price. When Nothing it is omitted from
        ''' the XML; after reading, it stays Nothing if the element was absent.
        ''' </summary>
        Private variablePriceInputField As VariablePriceInput

        ''' <summary>
        ''' A ULong value type can never be Nothing, so absence is tracked by
        ''' maxIssueQuantityFieldSpecified next to it.
        ''' </summary>
        Private maxIssueQuantityField As ULong

        Private maxIssueQuantityFieldSpecified As Boolean

        Private minIssueQuantityField As ULong

        Private minIssueQuantityFieldSpecified As Boolean

        Private issueValidityPeriodIdField As String

        Private additionalProductItemsField() As AdditionalProductItemMapItem

        Private defaultConsumerCategoryIdField As String

        Private defaultPriceCategoryIdField As String

        Private externalContingentManagementField As Boolean

        Public Property ContactRequired() As Boolean
            Get
                Return Me.contactRequiredField
            End Get
            Set(ByVal value As Boolean)
                Me.contactRequiredField = value
            End Set
        End Property

        Public Property VariablePriceInput() As VariablePriceInput
            Get
                Return Me.variablePriceInputField
            End Get
            Set(ByVal value As VariablePriceInput)
                Me.variablePriceInputField = value
            End Set
        End Property

        ''' <summary>
        ''' This value reaches the XML only while MaxIssueQuantitySpecified is True. Assigning a
        ''' number here does not raise the flag, so a caller that sets MaxIssueQuantity = 10 alone
        ''' still produces output with no MaxIssueQuantity element.
        ''' </summary>
        Public Property MaxIssueQuantity() As ULong
            Get
                Return Me.maxIssueQuantityField
            End Get
            Set(ByVal value As ULong)
                Me.maxIssueQuantityField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows XmlSerializer's Specified naming pattern: the serializer reads this flag to
        ''' decide whether to write MaxIssueQuantity, and sets it True when a MaxIssueQuantity
        ''' element is read. XmlIgnore keeps the flag itself out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property MaxIssueQuantitySpecified() As Boolean
            Get
                Return Me.maxIssueQuantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxIssueQuantityFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Same pairing as MaxIssueQuantity. It is written only when MinIssueQuantitySpecified is
        ''' True, and nothing here compares it with the maximum.
        ''' </summary>
        Public Property MinIssueQuantity() As ULong
            Get
                Return Me.minIssueQuantityField
            End Get
            Set(ByVal value As ULong)
                Me.minIssueQuantityField = value
            End Set
        End Property

        ''' <summary>
        ''' The Specified flag for MinIssueQuantity. It starts False, so a fresh product writes no
        ''' minimum until a caller sets the flag or a document that contains the element is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property MinIssueQuantitySpecified() As Boolean
            Get
                Return Me.minIssueQuantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minIssueQuantityFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A reference by id only. The string is stored as given and is omitted from the output
        ''' when Nothing.
        ''' </summary>
        Public Property IssueValidityPeriodId() As String
            Get
                Return Me.issueValidityPeriodIdField
            End Get
            Set(ByVal value As String)
                Me.issueValidityPeriodIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Written as an AdditionalProductItems wrapper element holding one child element per map
        ''' item. IsNullable False means array slots that are Nothing are not written as nil
        ''' elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property AdditionalProductItems() As AdditionalProductItemMapItem()
            Get
                Return Me.additionalProductItemsField
            End Get
            Set(ByVal value() As AdditionalProductItemMapItem)
                ' Stores the array reference. Adding items means assigning a new, larger array,
                ' because .NET arrays cannot grow in place.
                Me.additionalProductItemsField = value
            End Set
        End Property

        ''' <summary>
        ''' The default consumer and price category ids are independent strings. Nothing here checks
        ''' that the pair appears in AdditionalProductItems or in any PriceMap.
        ''' </summary>
        Public Property DefaultConsumerCategoryId() As String
            Get
                Return Me.defaultConsumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.defaultConsumerCategoryIdField = value
            End Set
        End Property

        Public Property DefaultPriceCategoryId() As String
            Get
                Return Me.defaultPriceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.defaultPriceCategoryIdField = value
            End Set
        End Property

        ''' <summary>
        ''' DefaultValue(False) makes XmlSerializer skip writing this member while it is False. When
        ''' the element is missing on read, the property keeps whatever the constructor set, which
        ''' is why both constructors assign False explicitly.
        ''' </summary>
        <System.ComponentModel.DefaultValueAttribute(False)> _
        Public Property ExternalContingentManagement() As Boolean
            Get
                Return Me.externalContingentManagementField
            End Get
            Set(ByVal value As Boolean)
                Me.externalContingentManagementField = value
            End Set
        End Property

        ''' <summary>
        ''' Public parameterless constructor, which XmlSerializer needs to create instances while
        ''' reading. The base Product constructor runs first.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            ' Matches the DefaultValue(False) on ExternalContingentManagement, so an absent
            ' element and a freshly built object agree.
            Me.externalContingentManagementField = False
        End Sub

        ''' <summary>
        ''' Convenience constructor that sets the Id member inherited from Product. TicketProduct's
        ''' Id constructor routes through here, so the Id assignment happens before any
        ''' TicketProduct defaults are applied.
        ''' </summary>
        Public Sub New(ByVal Id As String)
            MyBase.New()
            ' Goes through the inherited Id member rather than a field. In VB, MyBase.New must be
            ' the first statement, so the base object already exists at this point.
            Me.Id = Id
            Me.externalContingentManagementField = False
        End Sub
    End Class

    ''' <summary>
    ''' Einschränkungen für den variablen Preis 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class VariablePriceInput

        ''' <summary>
        ''' Both bounds are Money references and have no Specified flags. Either may be Nothing, and
        ''' then that bound is omitted from the XML. The class stores the two values without
        ''' comparing them.
        ''' </summary>
        Private variablePriceMinField As Money

        Private variablePriceMaxField As Money

        Public Property VariablePriceMin() As Money
            Get
                Return Me.variablePriceMinField
            End Get
            Set(ByVal value As Money)
                Me.variablePriceMinField = value
            End Set
        End Property

        Public Property VariablePriceMax() As Money
            Get
                Return Me.variablePriceMaxField
            End Get
            Set(ByVal value As Money)
                Me.variablePriceMaxField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Währung 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Money

        ''' <summary>
        ''' Decimal keeps base-10 amounts exact, so 0.10 plus 0.20 gives exactly 0.30, which Double
        ''' cannot. The serializer writes it as an xsd:decimal string.
        ''' </summary>
        Private amountField As Decimal

        ''' <summary>
        ''' Always written, with no Specified flag. A Money object created without setting it
        ''' carries the enum member whose value is 0, whatever Amount holds.
        ''' </summary>
        Private currencyCodeField As CurrencyCodeEnum

        Public Property Amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As Decimal)
                Me.amountField = value
            End Set
        End Property

        Public Property CurrencyCode() As CurrencyCodeEnum
            Get
                Return Me.currencyCodeField
            End Get
            Set(ByVal value As CurrencyCodeEnum)
                Me.currencyCodeField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ein Eintrag in der Map Zusatzartikel auf Geschäftslegendenumsetzung 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AdditionalProductItemMapItem

        ''' <summary>
        ''' A key/value pair. An array of these, such as MerchandizeProduct.AdditionalProductItems,
        ''' acts as a map in the XML. Nothing here rejects two entries with equal keys, so lookups
        ''' over the array see every duplicate.
        ''' </summary>
        Private keyField As AdditionalProductItemMapItemKey

        Private valueField As AdditionalProductItemMapItemValue

        Public Property Key() As AdditionalProductItemMapItemKey
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As AdditionalProductItemMapItemKey)
                Me.keyField = value
            End Set
        End Property

        Public Property Value() As AdditionalProductItemMapItemValue
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As AdditionalProductItemMapItemValue)
                Me.valueField = value
            End Set
        End Property
        ''' <summary>
        ''' Builds a fresh key from the two category ids and stores the given value object by
        ''' reference. For example, New AdditionalProductItemMapItem("A", "B", v) yields
        ''' Key.ConsumerCategoryId "A", Key.PriceCategoryId "B" and Value v.
        ''' </summary>
        Public Sub New(ConsumerCategoryId As String, PriceCategoryId As String, Value As AdditionalProductItemMapItemValue)
            Me.Key = New AdditionalProductItemMapItemKey(ConsumerCategoryId, PriceCategoryId)
            Me.Value = Value
        End Sub

        ''' <summary>
        ''' Empty public constructor kept because XmlSerializer can only create instances through a
        ''' parameterless one. A Key and Value made this way start as Nothing until set.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Key für ein Eintrag in der Map Zusatzartikel auf Geschäftslegendenumsetzung 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AdditionalProductItemMapItemKey

        ''' <summary>
        ''' The two category ids form the key. Either may be Nothing, and a Nothing id is left out
        ''' of the serialized key.
        ''' </summary>
        Private consumerCategoryIdField As String

        Private priceCategoryIdField As String

        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property
        ''' <summary>
        ''' Assigns the backing fields directly. Because the properties only store their value, this
        ''' has the same effect as going through ConsumerCategoryId and PriceCategoryId.
        ''' </summary>
        Public Sub New(ConsumerCategoryId As String, PriceCategoryId As String)
            Me.consumerCategoryIdField = ConsumerCategoryId
            Me.priceCategoryIdField = PriceCategoryId
        End Sub

        ''' <summary>
        ''' Parameterless constructor required for deserialization. The key fields stay Nothing
        ''' until the serializer or a caller fills them.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Wert eines Eintrags in der Map Zusatzartikel auf Geschäftslegendenumsetzung 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AdditionalProductItemMapItemValue

        ''' <summary>
        ''' The value side of the map entry holds exactly one AdditionalProductItem reference,
        ''' omitted from the XML when Nothing.
        ''' </summary>
        Private additionalProductItemField As AdditionalProductItem

        Public Property AdditionalProductItem() As AdditionalProductItem
            Get
                Return Me.additionalProductItemField
            End Get
            Set(ByVal value As AdditionalProductItem)
                Me.additionalProductItemField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Zusatzartikeldaten; kann  nicht auch selbst Zusatzartikel enthalten 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AdditionalProductItem

        ''' <summary>
        ''' Referenz auf den Artikel 
        ''' </summary>
        Private productIdField As String

        ''' <summary>
        ''' Anzahl Zusatzartikel 
        ''' </summary>
        Private quantityField As ULong

        ''' <summary>
        ''' z.B: Validierung 
        ''' </summary>
        Private usageTypeField As AdditionalProductUsageEnum

        ''' <summary>
        ''' Starts False through the constructor. It has no DefaultValue attribute, so unlike
        ''' ExternalContingentManagement it is written on every item.
        ''' </summary>
        Private issueOnSameTicketField As Boolean

        ''' <summary>
        ''' Stores category ids; the ConsumerCategoryIds property sets their XML element names.
        ''' </summary>
        Private consumerCategoryIdsField() As String

        Private attributesField() As Attribute

        ''' <summary>
        ''' Per-item print masks, kept separately from TicketProduct.PrintMaskMap. The two arrays
        ''' are not linked by anything in this file.
        ''' </summary>
        Private printMaskMapField() As PrintMaskMapItem

        ''' <summary>
        ''' Explicit parameterless constructor. MyBase.New calls Object's constructor, and
        ''' IssueOnSameTicket is then set to its stated starting value of False.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.issueOnSameTicketField = False
        End Sub

        Public Property ProductId() As String
            Get
                Return Me.productIdField
            End Get
            Set(ByVal value As String)
                Me.productIdField = value
            End Set
        End Property

        ''' <summary>
        ''' A ULong with no Specified flag, so the item count is always written, as 0 when unset.
        ''' </summary>
        Public Property Quantity() As ULong
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As ULong)
                Me.quantityField = value
            End Set
        End Property

        ''' <summary>
        ''' Always serialized; the enum member with value 0 is written if it was never assigned.
        ''' </summary>
        Public Property UsageType() As AdditionalProductUsageEnum
            Get
                Return Me.usageTypeField
            End Get
            Set(ByVal value As AdditionalProductUsageEnum)
                Me.usageTypeField = value
            End Set
        End Property

        Public Property IssueOnSameTicket() As Boolean
            Get
                Return Me.issueOnSameTicketField
            End Get
            Set(ByVal value As Boolean)
                Me.issueOnSameTicketField = value
            End Set
        End Property

        ''' <summary>
        ''' Writes a ConsumerCategoryIds wrapper whose children are named CategoryId and placed in
        ''' the XML namespace given here, which differs from the class's own. For example, ids "A"
        ''' and "B" give two CategoryId children, and null strings are skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property ConsumerCategoryIds() As String()
            Get
                Return Me.consumerCategoryIdsField
            End Get
            Set(ByVal value() As String)
                Me.consumerCategoryIdsField = value
            End Set
        End Property

        ''' <summary>
        ''' Each Attribute child is placed in the namespace named here rather than the class's
        ''' namespace. The wrapper element keeps the property name Attributes.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value() As Attribute)
                Me.attributesField = value
            End Set
        End Property

        ''' <summary>
        ''' Wrapper element PrintMaskMap with one child per PrintMaskMapItem. Slots that are Nothing
        ''' produce no nil element.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property PrintMaskMap() As PrintMaskMapItem()
            Get
                Return Me.printMaskMapField
            End Get
            Set(ByVal value() As PrintMaskMapItem)
                Me.printMaskMapField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ein Eintrag in der Map Aufdruckmaske zu Ticketmedien 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PrintMaskMapItem

        ''' <summary>
        ''' Another key/value pair for a map held as an array. The key describes the ticket medium,
        ''' categories, attributes and usage, and the value names the mask and medium to use.
        ''' </summary>
        Private keyField As PrintMaskMapItemKey

        Private valueField As PrintMaskMapItemValue

        Public Property Key() As PrintMaskMapItemKey
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As PrintMaskMapItemKey)
                Me.keyField = value
            End Set
        End Property

        Public Property Value() As PrintMaskMapItemValue
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As PrintMaskMapItemValue)
                Me.valueField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Key-Teil eines Eintrags in der Map Aufdruckmaske zu Ticketmedien 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PrintMaskMapItemKey

        ''' <summary>
        ''' Always written because it is an enum value type with no Specified flag.
        ''' </summary>
        Private ticketMediaTypeField As TicketMediaTypeEnum

        ''' <summary>
        ''' The category ids in this key are optional strings, left out when Nothing. They are not
        ''' checked against any other map.
        ''' </summary>
        Private consumerCategoryIdField As String

        Private priceCategoryIdField As String

        ''' <summary>
        ''' Attributes is an array held by reference, so two keys can share one array if a caller
        ''' assigns it to both.
        ''' </summary>
        Private attributesField() As Attribute

        ''' <summary>
        ''' Like TicketMediaType, this usage value is always serialized and falls back to the enum
        ''' member with value 0.
        ''' </summary>
        Private printMaskUsageField As PrintMaskUsageEnum

        Public Property TicketMediaType() As TicketMediaTypeEnum
            Get
                Return Me.ticketMediaTypeField
            End Get
            Set(ByVal value As TicketMediaTypeEnum)
                Me.ticketMediaTypeField = value
            End Set
        End Property

        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Same wrapping as the other Attributes properties: items go in the namespace named here
        ''' and are not emitted as nil.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value() As Attribute)
                Me.attributesField = value
            End Set
        End Property

        Public Property PrintMaskUsage() As PrintMaskUsageEnum
            Get
                Return Me.printMaskUsageField
            End Get
            Set(ByVal value As PrintMaskUsageEnum)
                Me.printMaskUsageField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Wert-Teil eines Eintrags in der Map Aufdruckmaske zu Ticketmedien 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PrintMaskMapItemValue

        ''' <summary>
        ''' Both ids are plain strings stored as given and omitted from the XML when Nothing.
        ''' </summary>
        Private printMaskIdField As String

        Private ticketMediaIdField As String

        Public Property PrintMaskId() As String
            Get
                Return Me.printMaskIdField
            End Get
            Set(ByVal value As String)
                Me.printMaskIdField = value
            End Set
        End Property

        Public Property TicketMediaId() As String
            Get
                Return Me.ticketMediaIdField
            End Get
            Set(ByVal value As String)
                Me.ticketMediaIdField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Paket 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PackageProduct
        Inherits MerchandizeProduct

        ''' <summary>
        ''' The minimum count of package items, paired with minItemQuantityFieldSpecified because a
        ''' ULong cannot express absence.
        ''' </summary>
        Private minItemQuantityField As ULong

        Private minItemQuantityFieldSpecified As Boolean

        Private packageItemsField() As PackageItem

        Public Property MinItemQuantity() As ULong
            Get
                Return Me.minItemQuantityField
            End Get
            Set(ByVal value As ULong)
                Me.minItemQuantityField = value
            End Set
        End Property

        ''' <summary>
        ''' Follows the Specified pattern: MinItemQuantity is written only while this is True. For
        ''' example, MinItemQuantity = 2 with this flag False produces no MinItemQuantity element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property MinItemQuantitySpecified() As Boolean
            Get
                Return Me.minItemQuantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minItemQuantityFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Serialized as a PackageItems wrapper holding one child per PackageItem. The count here
        ''' is not compared with MinItemQuantity.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property PackageItems() As PackageItem()
            Get
                Return Me.packageItemsField
            End Get
            Set(ByVal value() As PackageItem)
                Me.packageItemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Only the parameterless constructor exists, and it runs MerchandizeProduct.New(), so
        ''' ExternalContingentManagement starts False. A PackageProduct gets its Id through the
        ''' inherited property, because no Id constructor is declared.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class

    ''' <summary>
    ''' Artikelinformation 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PackageItem

        ''' <summary>
        ''' Reference to the contained product by id only; nothing here resolves it.
        ''' </summary>
        Private productIdField As String

        Private quantityField As ULong

        ''' <summary>
        ''' Optional range for a variable quantity of this element. When Nothing it is left out, and
        ''' the fixed Quantity is still written regardless.
        ''' </summary>
        Private variablePackageItemField As VariableQuantityInput

        Private consumerCategoryIdField As String

        Private attributesField() As Attribute

        ''' <summary>
        ''' Sort position, optional through sortOrderFieldSpecified. Without the flag, even a
        ''' SortOrder of 5 is not written.
        ''' </summary>
        Private sortOrderField As ULong

        Private sortOrderFieldSpecified As Boolean

        Public Property ProductId() As String
            Get
                Return Me.productIdField
            End Get
            Set(ByVal value As String)
                Me.productIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Always serialized, as 0 if unset, because there is no Specified flag for it.
        ''' </summary>
        Public Property Quantity() As ULong
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As ULong)
                Me.quantityField = value
            End Set
        End Property

        Public Property VariablePackageItem() As VariableQuantityInput
            Get
                Return Me.variablePackageItemField
            End Get
            Set(ByVal value As VariableQuantityInput)
                Me.variablePackageItemField = value
            End Set
        End Property

        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Attributes written under a wrapper element, with each item in the namespace named in the
        ''' attribute.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value() As Attribute)
                Me.attributesField = value
            End Set
        End Property

        Public Property SortOrder() As ULong
            Get
                Return Me.sortOrderField
            End Get
            Set(ByVal value As ULong)
                Me.sortOrderField = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer writes SortOrder only while this is True and sets it True when reading a
        ''' SortOrder element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SortOrderSpecified() As Boolean
            Get
                Return Me.sortOrderFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sortOrderFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Variable Menge eines Zusatzartikels oder eines Paketelementes 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class VariableQuantityInput

        ''' <summary>
        ''' Minimum and maximum each carry their own Specified flag, so either bound can be present
        ''' without the other.
        ''' </summary>
        Private minQuantityField As ULong

        Private minQuantityFieldSpecified As Boolean

        Private maxQuantityField As ULong

        Private maxQuantityFieldSpecified As Boolean

        ''' <summary>
        ''' Written only when MinQuantitySpecified is True. For example, MinQuantity 1 with the flag
        ''' set, plus MaxQuantity 5 with its flag clear, produces only a MinQuantity element.
        ''' </summary>
        Public Property MinQuantity() As ULong
            Get
                Return Me.minQuantityField
            End Get
            Set(ByVal value As ULong)
                Me.minQuantityField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps this flag out of the XML; the serializer reads it to decide whether
        ''' MinQuantity is written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property MinQuantitySpecified() As Boolean
            Get
                Return Me.minQuantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.minQuantityFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' The upper bound is written only when MaxQuantitySpecified is True. The class does not
        ''' compare it with MinQuantity.
        ''' </summary>
        Public Property MaxQuantity() As ULong
            Get
                Return Me.maxQuantityField
            End Get
            Set(ByVal value As ULong)
                Me.maxQuantityField = value
            End Set
        End Property

        ''' <summary>
        ''' The Specified flag for MaxQuantity. It starts False and is set True by the serializer
        ''' when a MaxQuantity element is read.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property MaxQuantitySpecified() As Boolean
            Get
                Return Me.maxQuantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.maxQuantityFieldSpecified = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Ticketartikel; kann Zusatzartikel enthalten 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(ValidationProduct))> _
    Public Class TicketProduct
        Inherits MerchandizeProduct

        ''' <summary>
        ''' Coding and Printing start True, which differs from Boolean's own default. The
        ''' constructors set them so that objects agree with the DefaultValue(True) attributes.
        ''' </summary>
        Private codingField As Boolean

        Private printingField As Boolean

        ''' <summary>
        ''' Starts as NoOptionalMandatoryEnum.no in both constructors. There is no DefaultValue
        ''' attribute, so it is always written.
        ''' </summary>
        Private photoRequiredField As NoOptionalMandatoryEnum

        Private depotPossibleField As Boolean

        Private predatingPossibleField As Boolean

        Private defaultTicketMediaIdField As String

        Private validityCategoryIdField As String

        Private printMaskMapField() As PrintMaskMapItem

        ''' <summary>
        ''' Runs MerchandizeProduct.New() first, then applies the ticket defaults. ValidationProduct
        ''' declares no constructor, so its implicit one calls this and inherits the same starting
        ''' values.
        ''' </summary>
        Public Sub New()
            MyBase.New()
            Me.codingField = True
            Me.printingField = True
            Me.photoRequiredField = NoOptionalMandatoryEnum.no
            Me.depotPossibleField = False
        End Sub

        ''' <summary>
        ''' Because of DefaultValue(True), XmlSerializer writes Coding only when it is False. When
        ''' the element is absent on read, the value set in the constructor stays in place.
        ''' </summary>
        <System.ComponentModel.DefaultValueAttribute(True)> _
        Public Property Coding() As Boolean
            Get
                Return Me.codingField
            End Get
            Set(ByVal value As Boolean)
                Me.codingField = value
            End Set
        End Property

        ''' <summary>
        ''' Same rule as Coding: True is omitted from the XML, and only False is written out.
        ''' </summary>
        <System.ComponentModel.DefaultValueAttribute(True)> _
        Public Property Printing() As Boolean
            Get
                Return Me.printingField
            End Get
            Set(ByVal value As Boolean)
                Me.printingField = value
            End Set
        End Property

        Public Property PhotoRequired() As NoOptionalMandatoryEnum
            Get
                Return Me.photoRequiredField
            End Get
            Set(ByVal value As NoOptionalMandatoryEnum)
                Me.photoRequiredField = value
            End Set
        End Property

        ''' <summary>
        ''' Set False in the constructors but carries no DefaultValue attribute, so it is always
        ''' written.
        ''' </summary>
        Public Property DepotPossible() As Boolean
            Get
                Return Me.depotPossibleField
            End Get
            Set(ByVal value As Boolean)
                Me.depotPossibleField = value
            End Set
        End Property

        ''' <summary>
        ''' Not assigned in either constructor, so it starts at Boolean's default False. It is
        ''' always written.
        ''' </summary>
        Public Property PredatingPossible() As Boolean
            Get
                Return Me.predatingPossibleField
            End Get
            Set(ByVal value As Boolean)
                Me.predatingPossibleField = value
            End Set
        End Property

        ''' <summary>
        ''' Optional id strings; each is left out of the output when Nothing.
        ''' </summary>
        Public Property DefaultTicketMediaId() As String
            Get
                Return Me.defaultTicketMediaIdField
            End Get
            Set(ByVal value As String)
                Me.defaultTicketMediaIdField = value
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

        ''' <summary>
        ''' Ticket-level print mask map, serialized under a PrintMaskMap wrapper. Items that are
        ''' Nothing are skipped.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property PrintMaskMap() As PrintMaskMapItem()
            Get
                Return Me.printMaskMapField
            End Get
            Set(ByVal value() As PrintMaskMapItem)
                Me.printMaskMapField = value
            End Set
        End Property
        ''' <summary>
        ''' Repeats the defaults of the parameterless constructor after MyBase.New(Id) has set Id
        ''' and ExternalContingentManagement. Both routes produce the same starting values, so
        ''' changing one set of defaults means changing both.
        ''' </summary>
        Public Sub New(ByVal Id As String)
            MyBase.New(Id)
            Me.codingField = True
            Me.printingField = True
            Me.photoRequiredField = NoOptionalMandatoryEnum.no
            Me.depotPossibleField = False
        End Sub
    End Class

    ''' <summary>
    ''' Artikeltyp Validierung Typ Parkkarte 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class ValidationProduct
        Inherits TicketProduct

        ''' <summary>
        ''' ValidationCode and ValidationProvider are references that are omitted when Nothing.
        ''' ValidationType and ValidationValue are value types, so each has a Specified flag.
        ''' </summary>
        Private validationCodeField As String

        Private validationTypeField As ValidationTypeEnum

        Private validationTypeFieldSpecified As Boolean

        Private validationValueField As Decimal

        Private validationValueFieldSpecified As Boolean

        Private validationProviderField As ValidationProvider

        Public Property ValidationCode() As String
            Get
                Return Me.validationCodeField
            End Get
            Set(ByVal value As String)
                Me.validationCodeField = value
            End Set
        End Property

        ''' <summary>
        ''' Written only when ValidationTypeSpecified is True; otherwise no ValidationType element
        ''' appears, whatever value is stored here.
        ''' </summary>
        Public Property ValidationType() As ValidationTypeEnum
            Get
                Return Me.validationTypeField
            End Get
            Set(ByVal value As ValidationTypeEnum)
                Me.validationTypeField = value
            End Set
        End Property

        ''' <summary>
        ''' The serializer checks this flag before writing ValidationType and sets it True when
        ''' reading that element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidationTypeSpecified() As Boolean
            Get
                Return Me.validationTypeFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validationTypeFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Decimal for exact amounts. It is written only while ValidationValueSpecified is True, so
        ''' a value of 0 with the flag set is still output as 0.
        ''' </summary>
        Public Property ValidationValue() As Decimal
            Get
                Return Me.validationValueField
            End Get
            Set(ByVal value As Decimal)
                Me.validationValueField = value
            End Set
        End Property

        ''' <summary>
        ''' Controls the output of ValidationValue. XmlIgnore keeps the flag out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidationValueSpecified() As Boolean
            Get
                Return Me.validationValueFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validationValueFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' A ValidationProvider object with its own id and names, stored by reference and omitted
        ''' when Nothing.
        ''' </summary>
        Public Property ValidationProvider() As ValidationProvider
            Get
                Return Me.validationProviderField
            End Get
            Set(ByVal value As ValidationProvider)
                Me.validationProviderField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Aussteller der Validierung 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class ValidationProvider

        ''' <summary>
        ''' Three optional strings, each left out of the XML when Nothing.
        ''' </summary>
        Private idField As String

        Private nameField As String

        Private additionalNameField As String

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        Public Property Name() As String
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As String)
                Me.nameField = value
            End Set
        End Property

        Public Property AdditionalName() As String
            Get
                Return Me.additionalNameField
            End Get
            Set(ByVal value As String)
                Me.additionalNameField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Preisliste 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PriceList

        ''' <summary>
        ''' Preislisten Id 
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' Namen der Preisliste 
        ''' </summary>
        Private nameField() As LocalizedText

        ''' <summary>
        ''' Gültigkeitsstartdatum 
        ''' </summary>
        Private validityStartDateField As Date

        ''' <summary>
        ''' Date is a value type whose default is Date.MinValue. This flag is what marks the start
        ''' date as present, and only when it is True is ValidityStartDate written.
        ''' </summary>
        Private validityStartDateFieldSpecified As Boolean

        ''' <summary>
        ''' Gültigkeitsenddatum 
        ''' </summary>
        Private validityEndDateField As Date

        ''' <summary>
        ''' Same role for the end date. Start and end are flagged separately, so a list can have an
        ''' open start or an open end.
        ''' </summary>
        Private validityEndDateFieldSpecified As Boolean

        ''' <summary>
        ''' Preisliste kann auch als Vorlage besogt werden 
        ''' </summary>
        Private isTemplateField As Boolean

        ''' <summary>
        ''' Always serialized, with no Specified flag or DefaultValue.
        ''' </summary>
        Private typeField As PriceTypeEnum

        ''' <summary>
        ''' Entries of the list; the PriceListItem property below decides their XML layout.
        ''' </summary>
        Private priceListItemField() As PriceListItem

        ''' <summary>
        ''' Referenz auf die zu benutzende Preislistengruppe 
        ''' </summary>
        Private groupIdField As String

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Names are written inside a Name wrapper, with each LocalizedText item in the namespace
        ''' named here.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.nameField = value
            End Set
        End Property

        Public Property ValidityStartDate() As Date
            Get
                Return Me.validityStartDateField
            End Get
            Set(ByVal value As Date)
                Me.validityStartDateField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlSerializer writes ValidityStartDate only while this is True. Setting the date alone
        ''' leaves it out of the XML.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidityStartDateSpecified() As Boolean
            Get
                Return Me.validityStartDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validityStartDateFieldSpecified = value
            End Set
        End Property

        Public Property ValidityEndDate() As Date
            Get
                Return Me.validityEndDateField
            End Get
            Set(ByVal value As Date)
                Me.validityEndDateField = value
            End Set
        End Property

        ''' <summary>
        ''' The end-date counterpart of ValidityStartDateSpecified, used the same way by the
        ''' serializer.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property ValidityEndDateSpecified() As Boolean
            Get
                Return Me.validityEndDateFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.validityEndDateFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Always written as true or false, because the property has no DefaultValue attribute.
        ''' </summary>
        Public Property IsTemplate() As Boolean
            Get
                Return Me.isTemplateField
            End Get
            Set(ByVal value As Boolean)
                Me.isTemplateField = value
            End Set
        End Property

        Public Property Type() As PriceTypeEnum
            Get
                Return Me.typeField
            End Get
            Set(ByVal value As PriceTypeEnum)
                Me.typeField = value
            End Set
        End Property

        ''' <summary>
        ''' XmlElement flattens the array, so each entry appears as a PriceListItem element directly
        ''' inside PriceList, with no wrapper. Three entries give three sibling elements.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute("PriceListItem")> _
        Public Property PriceListItem() As PriceListItem()
            Get
                Return Me.priceListItemField
            End Get
            Set(ByVal value() As PriceListItem)
                Me.priceListItemField = value
            End Set
        End Property

        Public Property GroupId() As String
            Get
                Return Me.groupIdField
            End Get
            Set(ByVal value As String)
                Me.groupIdField = value
            End Set
        End Property
        ''' <summary>
        ''' Empty public constructor, kept so XmlSerializer can create PriceList instances. All
        ''' fields start at their type defaults.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Preislisten-Eintrag 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class PriceListItem
        ''' <summary>
        ''' Id des zugrunde liegenden Preisintervalls 
        ''' </summary>
        Private timePeriodIdField As String

        ''' <summary>
        ''' Anzahl der Schritte 
        ''' </summary>
        Private quantityField As ULong

        ''' <summary>
        ''' The Specified flag for Quantity. The serializer sets it True when a Quantity element is
        ''' read.
        ''' </summary>
        Private quantityFieldSpecified As Boolean

        ''' <summary>
        ''' Wert mit Einheit, z.B. Parkdauer. 
        ''' </summary>
        Private valueField As Value

        ''' <summary>
        ''' Priorität, mit der Preis gewählt wird 
        ''' </summary>
        Private priorityField As ULong

        ''' <summary>
        ''' Anwendungsattribute z.B. Alter, Gewicht 
        ''' </summary>
        Private attributesField() As Attribute

        ''' <summary>
        ''' Referenz auf den Artikel, dem dieser Preis zugeordnet ist 
        ''' </summary>
        Private additionalProductItemOfIdField As String

        ''' <summary>
        ''' Referenz auf das Paket, dem dieser Preis zugeordnet ist 
        ''' </summary>
        Private packageItemOfIdField As String

        ''' <summary>
        ''' True, falls der Preislisteneintrag nur als Vorlage dient 
        ''' </summary>
        Private isTemplateField As Boolean

        ''' <summary>
        ''' Stückpreis 
        ''' </summary>
        Private unitPriceField As Money

        ''' <summary>
        ''' Wert bis zu dem der Preis 
        ''' </summary>
        Private valueUntilField As Value

        ''' <summary>
        ''' Schrittweite 
        ''' </summary>
        Private intervalStepField As Value

        Public Property TimePeriodId() As String
            Get
                Return Me.timePeriodIdField
            End Get
            Set(ByVal value As String)
                Me.timePeriodIdField = value
            End Set
        End Property

        Public Property Quantity() As ULong
            Get
                Return Me.quantityField
            End Get
            Set(ByVal value As ULong)
                Me.quantityField = value
            End Set
        End Property

        ''' <summary>
        ''' Quantity is written only while this is True. For example, Quantity 3 with this flag
        ''' False produces no Quantity element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property QuantitySpecified() As Boolean
            Get
                Return Me.quantityFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.quantityFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Value, ValueUntil and IntervalStep are separate Value objects. Each is omitted when
        ''' Nothing, and none is derived from another here.
        ''' </summary>
        Public Property Value() As Value
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Value)
                Me.valueField = value
            End Set
        End Property

        ''' <summary>
        ''' Has no Specified flag, so Priority is always written; an entry where it was never set
        ''' writes 0.
        ''' </summary>
        Public Property Priority() As ULong
            Get
                Return Me.priorityField
            End Get
            Set(ByVal value As ULong)
                Me.priorityField = value
            End Set
        End Property

        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Attributes() As Attribute()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value() As Attribute)
                Me.attributesField = value
            End Set
        End Property

        Public Property AdditionalProductItemOfId() As String
            Get
                Return Me.additionalProductItemOfIdField
            End Get
            Set(ByVal value As String)
                Me.additionalProductItemOfIdField = value
            End Set
        End Property

        Public Property PackageItemOfId() As String
            Get
                Return Me.packageItemOfIdField
            End Get
            Set(ByVal value As String)
                Me.packageItemOfIdField = value
            End Set
        End Property

        ''' <summary>
        ''' Always written as true or false, independently of PriceList.IsTemplate; the two flags
        ''' are not linked here.
        ''' </summary>
        Public Property IsTemplate() As Boolean
            Get
                Return Me.isTemplateField
            End Get
            Set(ByVal value As Boolean)
                Me.isTemplateField = value
            End Set
        End Property

        ''' <summary>
        ''' A Money object, so the amount and currency travel together. It is omitted when Nothing.
        ''' </summary>
        Public Property UnitPrice() As Money
            Get
                Return Me.unitPriceField
            End Get
            Set(ByVal value As Money)
                Me.unitPriceField = value
            End Set
        End Property

        Public Property ValueUntil() As Value
            Get
                Return Me.valueUntilField
            End Get
            Set(ByVal value As Value)
                Me.valueUntilField = value
            End Set
        End Property

        Public Property IntervalStep() As Value
            Get
                Return Me.intervalStepField
            End Get
            Set(ByVal value As Value)
                Me.intervalStepField = value
            End Set
        End Property
        ''' <summary>
        ''' Parameterless constructor used by XmlSerializer. Every reference field starts as
        ''' Nothing, and every number starts at 0.
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Beschreibung eines Wertes mit Einheit 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Value

        ''' <summary>
        ''' An exact Decimal amount paired with a unit. Both members are always written when the
        ''' Value object itself is present.
        ''' </summary>
        Private amountField As Decimal

        Private unitField As ValueUnitEnum

        Public Property Amount() As Decimal
            Get
                Return Me.amountField
            End Get
            Set(ByVal value As Decimal)
                Me.amountField = value
            End Set
        End Property

        Public Property Unit() As ValueUnitEnum
            Get
                Return Me.unitField
            End Get
            Set(ByVal value As ValueUnitEnum)
                Me.unitField = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Steuersatz 
    ''' </summary>
    <System.SerializableAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
     System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.ComponentModel.DesignerCategoryAttribute("code"), _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class TaxRate


        ''' <summary>
        ''' A tax rate groups an id, localized descriptions and its TaxRateItem entries.
        ''' </summary>
        Private idField As String

        Private descriptionField() As LocalizedText

        Private taxRateItemsField() As TaxRateItem

        Public Property Id() As String
            Get
                Return Me.idField
            End Get
            Set(ByVal value As String)
                Me.idField = value
            End Set
        End Property

        ''' <summary>
        ''' Descriptions go in a Description wrapper, with items in the namespace given here; null
        ''' items are not written.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common", IsNullable:=False)> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value() As LocalizedText)
                Me.descriptionField = value
            End Set
        End Property

        ''' <summary>
        ''' A TaxRateItems wrapper holding one element per item.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property TaxRateItems() As TaxRateItem()
            Get
                Return Me.taxRateItemsField
            End Get
            Set(ByVal value() As TaxRateItem)
                Me.taxRateItemsField = value
            End Set
        End Property

        ''' <summary>
        ''' Der Konstruktor zwingt die Angabe der Id des Steuersatzes. 
        ''' </summary>
        ''' <param name="Id">Die Id des Steuersatzes</param>
        Public Sub New(ByVal Id As String)
            ' Goes through the Id property, which only stores the string, so Nothing or an empty
            ' id is accepted as given.
            Me.Id = Id
        End Sub

        ''' <summary>
        ''' Den Default-Konstruktor selber definieren, da einen anderen Konstruktor vorhanden ist 
        ''' </summary>
        Public Sub New()

        End Sub
    End Class

End Namespace
