' Declares the XML-serializable data classes of a catalog exchanged through a SOAP service.
' Catalog is the root and holds arrays of products, price lists, tax rates and category lists.
' Each Product carries localized names, category ids, calculation settings and an attribute map,
' and each map entry pairs a consumer/price category key with an Attribute whose value is one of
' several typed AttributeValue subclasses. XmlSerializer attributes fix the shape: array
' attributes set item element names and namespaces, XmlInclude lists the concrete subclasses, and
' each optional value-type member has a companion Specified flag that decides whether it is
' written. Catalog also offers serialize and deserialize wrappers around XmlManager and a
' reflection-based clean that walks an object graph and sets empty generic collections to Nothing.
Namespace GDTACommon


#Region " DTA Classes "

    ''' <summary>
    ''' Root of the catalog document. Every collection is an array that stays Nothing until it is
    ''' set. The serialize, deserialize and clean helpers are Shared members that take the object as
    ''' an argument rather than acting on Me.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractor")> _
    Public Class Catalog

        ''' <summary>
        ''' Plain string with no checks; Nothing means XmlSerializer leaves the element out, and the
        ''' same holds for every reference-typed member in these classes.
        ''' </summary>
        Private catalogIdField As String

        ''' <summary>
        ''' Each array below is written as a wrapper element named after its property, with one item
        ''' element per entry; IsNullable False on the item attribute means Nothing entries inside
        ''' an array are skipped rather than written as nil.
        ''' </summary>
        Private productsField() As Product

        Private priceListsField() As PriceList

        ''' <summary>
        ''' TaxRates, PrintMasks and TicketMedias follow the same wrapper-and-item pattern, with
        ''' items in the catalog schema namespace.
        ''' </summary>
        Private taxRatesField() As TaxRate

        Private printMasksField() As PrintMask

        Private ticketMediasField() As TicketMedia

        ''' <summary>
        ''' From here on the item elements are qualified with the common schema namespace instead of
        ''' the catalog one; changing either namespace changes which XML deserialize accepts for
        ''' these arrays.
        ''' </summary>
        Private attributeTypesField() As AttributeType

        Private timePeriodsField() As TimePeriod

        ''' <summary>
        ''' Consumer, product and price categories share the Category type; only the property, and
        ''' so the wrapper element name, tells them apart.
        ''' </summary>
        Private consumerCategoriesField() As Category

        Private productCategoriesField() As Category

        Private validityCategoriesField() As ValidityCategory

        Private priceCategoriesField() As Category

        ''' <summary>
        ''' No Specified companion exists, so this Boolean is always written, False included, and it
        ''' reads as False when the element is absent.
        ''' </summary>
        Private swissTaxCalculationModeField As Boolean

        '''<remarks/>
        Public Property CatalogId() As String
            Get
                Return Me.catalogIdField
            End Get
            Set(ByVal value As String)
                Me.catalogIdField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
        Public Property Products() As Product()
            Get
                Return Me.productsField
            End Get
            Set(ByVal value As Product())
                Me.productsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
        Public Property PriceLists() As PriceList()
            Get
                Return Me.priceListsField
            End Get
            Set(ByVal value As PriceList())
                Me.priceListsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
        Public Property TaxRates() As TaxRate()
            Get
                Return Me.taxRatesField
            End Get
            Set(ByVal value As TaxRate())
                Me.taxRatesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
        Public Property PrintMasks() As PrintMask()
            Get
                Return Me.printMasksField
            End Get
            Set(ByVal value As PrintMask())
                Me.printMasksField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
        Public Property TicketMedias() As TicketMedia()
            Get
                Return Me.ticketMediasField
            End Get
            Set(ByVal value As TicketMedia())
                Me.ticketMediasField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property AttributeTypes() As AttributeType()
            Get
                Return Me.attributeTypesField
            End Get
            Set(ByVal value As AttributeType())
                Me.attributeTypesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property TimePeriods() As TimePeriod()
            Get
                Return Me.timePeriodsField
            End Get
            Set(ByVal value As TimePeriod())
                Me.timePeriodsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property ConsumerCategories() As Category()
            Get
                Return Me.consumerCategoriesField
            End Get
            Set(ByVal value As Category())
                Me.consumerCategoriesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property ProductCategories() As Category()
            Get
                Return Me.productCategoriesField
            End Get
            Set(ByVal value As Category())
                Me.productCategoriesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property ValidityCategories() As ValidityCategory()
            Get
                Return Me.validityCategoriesField
            End Get
            Set(ByVal value As ValidityCategory())
                Me.validityCategoriesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property PriceCategories() As Category()
            Get
                Return Me.priceCategoriesField
            End Get
            Set(ByVal value As Category())
                Me.priceCategoriesField = value
            End Set
        End Property

        '''<remarks/>
        Public Property SwissTaxCalculationMode() As Boolean
            Get
                Return Me.swissTaxCalculationModeField
            End Get
            Set(ByVal value As Boolean)
                Me.swissTaxCalculationModeField = value
            End Set
        End Property

        ''' <summary>
        ''' Builds a new XmlManager bound to the Catalog type on each call; the Boolean result and
        ''' the text placed in xml both come from that manager.
        ''' </summary>
        Public Shared Function serialize(ByVal obj As Catalog, ByRef xml As String) As Boolean
            Dim Manager As XmlManager = New XmlManager(GetType(Catalog))
            Return Manager.serialize(obj, xml)
        End Function

        ''' <summary>
        ''' Mirror of serialize: the manager fills obj through ByRef, and what obj holds when False
        ''' is returned depends on XmlManager.
        ''' </summary>
        Public Shared Function deserialize(ByVal xml As String, ByRef obj As Catalog) As Boolean
            Dim Manager As XmlManager = New XmlManager(GetType(Catalog))
            Return Manager.deserialize(xml, obj)
        End Function

        ''' <summary>
        ''' Recursively walks the public properties of the runtime type of o. Non-empty generic
        ''' collections are descended element by element, empty ones are replaced by Nothing, and
        ''' properties whose type lives in the Catalog namespace are descended when non-null;
        ''' String, Boolean and other System types match neither test and are left alone. Example: a
        ''' List(Of Attribute) property with zero items is set to Nothing, while one with two items
        ''' keeps both and clean runs on each.
        ''' </summary>
        Public Shared Sub clean(ByVal o As Object)
            ' o must not be Nothing, because GetType is called on it at once, and the same holds
            ' for every recursive call.
            Dim typ As Type = o.GetType()
            Dim propertyInfos() As Reflection.PropertyInfo = typ.GetProperties()
            For Each propertyInfo As Reflection.PropertyInfo In propertyInfos
                ' The namespace prefix test selects generic collection types such as List(Of T);
                ' the IEnumerable check below confirms that the value can be enumerated before it
                ' is read.
                If propertyInfo.PropertyType.Namespace.StartsWith("System.Collections.Generic") Then
                    'Need to check it is somthing like List(Of WelbeLor.GDTACommon.Attribute)
                    If GetType(System.Collections.IEnumerable).IsAssignableFrom(propertyInfo.PropertyType) Then
                        ' TryCast gives Nothing for an unset property, which skips both the
                        ' nulling and the recursion.
                        Dim list As System.Collections.IEnumerable = TryCast(propertyInfo.GetValue(o, Nothing), System.Collections.IEnumerable)
                        If list IsNot Nothing Then
                            Dim enumerator As System.Collections.IEnumerator = list.GetEnumerator()
                            enumerator.Reset()
                            ' A first MoveNext that fails means the collection is empty; the
                            ' property is then set to Nothing, so XmlSerializer omits it instead
                            ' of writing an empty wrapper element.
                            If Not enumerator.MoveNext Then
                                propertyInfo.SetValue(o, Nothing, Nothing)
                            Else
                                ' Reset rewinds after the emptiness check so that the loop starts
                                ' at the first element instead of skipping it.
                                enumerator.Reset()
                                While enumerator.MoveNext()
                                    ' Elements are cleaned in place; a collection with at least
                                    ' one item is never replaced.
                                    clean(enumerator.Current)
                                End While
                            End If
                        End If
                    End If
                ElseIf propertyInfo.PropertyType.Namespace.StartsWith(GetType(Catalog).Namespace) Then
                    Dim subObject As Object = propertyInfo.GetValue(o, Nothing)
                    If subObject IsNot Nothing Then
                        ' There is no cycle guard, so the object graph must not contain reference
                        ' cycles or the recursion never ends.
                        clean(subObject)
                    End If
                End If
            Next
        End Sub
    End Class


    ''' <summary>
    ''' SOAP header that carries the contractor, client and user identity of the caller; as a
    ''' SoapHeader subclass it is written as its own root element in the header namespace rather
    ''' than in the message body.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractorheader"), _
    System.Xml.Serialization.XmlRootAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/contractorheader", IsNullable:=False)> _
    Public Class AuthenticationHeader
        Inherits System.Web.Services.Protocols.SoapHeader

        ''' <summary>
        ''' The four identity values are plain strings with no validation or encoding applied here;
        ''' Nothing leaves the matching header element out.
        ''' </summary>
        Private contractorIdField As String

        Private clientIdField As String

        Private userNameField As String

        Private passwordField As String

        Public Property ContractorId() As String
            Get
                Return Me.contractorIdField
            End Get
            Set(ByVal value As String)
                Me.contractorIdField = value
            End Set
        End Property

        Public Property ClientId() As String
            Get
                Return Me.clientIdField
            End Get
            Set(ByVal value As String)
                Me.clientIdField = value
            End Set
        End Property

        Public Property UserName() As String
            Get
                Return Me.userNameField
            End Get
            Set(ByVal value As String)
                Me.userNameField = value
            End Set
        End Property

        Public Property Password() As String
            Get
                Return Me.passwordField
            End Get
            Set(ByVal value As String)
                Me.passwordField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Abstract base of every product kind. XmlInclude registers the four concrete subclasses, so
    ''' XmlSerializer can write and read them through a Product-typed array and tag each one with
    ''' xsi:type.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog"), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(ValidationProduct)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(PackageProduct)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(MerchandizeProduct)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(TicketProduct))> _
    Public MustInherit Class Product

        ''' <summary>
        ''' Product id as plain text; uniqueness across the Products array of the catalog is not
        ''' enforced here.
        ''' </summary>
        Private idField As String

        ''' <summary>
        ''' Name and Description hold one LocalizedText per entry; nothing here stops two entries
        ''' with the same language code.
        ''' </summary>
        Private nameField() As LocalizedText

        Private descriptionField() As LocalizedText

        ''' <summary>
        ''' IsAdditionalProductOnly and AutomaticReceipt have no Specified companions, so they are
        ''' always written and default to False.
        ''' </summary>
        Private isAdditionalProductOnlyField As Boolean

        Private accountNumberField As String

        ''' <summary>
        ''' Plain text; this class performs no lookup or validation on it.
        ''' </summary>
        Private taxRateIdField As String

        Private automaticReceiptField As Boolean

        Private productCategoryIdField As String

        ''' <summary>
        ''' Both id lists write each entry as a CategoryId element inside a wrapper named after the
        ''' property, so only the wrapper shows which kind of category an id belongs to.
        ''' </summary>
        Private consumerCategoryIdsField() As String

        Private priceCategoryIdsField() As String

        ''' <summary>
        ''' Each entry is written as a PriceCalculationSetting element inside the
        ''' CalculationSettings wrapper.
        ''' </summary>
        Private calculationSettingsField() As CalculationSetting

        ''' <summary>
        ''' Attribute map entries pair a category key with an attribute value; see AttributeMapItem.
        ''' </summary>
        Private attributesField() As AttributeMapItem

        ''' <summary>
        ''' XmlElement instead of XmlArrayItem flattens this array: each PriceMap becomes its own
        ''' PriceMaps element directly under the product with no wrapper, and an empty or Nothing
        ''' array writes nothing at all.
        ''' </summary>
        Private priceMapsField() As PriceMap

        ''' <summary>
        ''' SortOrder is a ULong, so it cannot be negative, and it is written only while
        ''' SortOrderSpecified is True. Example: SortOrder = 5 with the flag left False produces no
        ''' SortOrder element, and reading a document without the element leaves SortOrder at 0 and
        ''' the flag False.
        ''' </summary>
        Private sortOrderField As ULong

        Private sortOrderFieldSpecified As Boolean

        ''' <summary>
        ''' Nature follows the same Specified pattern: setting Nature alone does not make it appear
        ''' in the XML.
        ''' </summary>
        Private natureField As ProductNatureEnum

        Private natureFieldSpecified As Boolean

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
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property Description() As LocalizedText()
            Get
                Return Me.descriptionField
            End Get
            Set(ByVal value As LocalizedText())
                Me.descriptionField = value
            End Set
        End Property

        '''<remarks/>
        Public Property IsAdditionalProductOnly() As Boolean
            Get
                Return Me.isAdditionalProductOnlyField
            End Get
            Set(ByVal value As Boolean)
                Me.isAdditionalProductOnlyField = value
            End Set
        End Property

        '''<remarks/>
        Public Property AccountNumber() As String
            Get
                Return Me.accountNumberField
            End Get
            Set(ByVal value As String)
                Me.accountNumberField = value
            End Set
        End Property

        '''<remarks/>
        Public Property TaxRateId() As String
            Get
                Return Me.taxRateIdField
            End Get
            Set(ByVal value As String)
                Me.taxRateIdField = value
            End Set
        End Property

        '''<remarks/>
        Public Property AutomaticReceipt() As Boolean
            Get
                Return Me.automaticReceiptField
            End Get
            Set(ByVal value As Boolean)
                Me.automaticReceiptField = value
            End Set
        End Property

        '''<remarks/>
        Public Property ProductCategoryId() As String
            Get
                Return Me.productCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.productCategoryIdField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property ConsumerCategoryIds() As String()
            Get
                Return Me.consumerCategoryIdsField
            End Get
            Set(ByVal value As String())
                Me.consumerCategoryIdsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("CategoryId", IsNullable:=False, [Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
        Public Property PriceCategoryIds() As String()
            Get
                Return Me.priceCategoryIdsField
            End Get
            Set(ByVal value As String())
                Me.priceCategoryIdsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute("PriceCalculationSetting", IsNullable:=False)> _
        Public Property CalculationSettings() As CalculationSetting()
            Get
                Return Me.calculationSettingsField
            End Get
            Set(ByVal value As CalculationSetting())
                Me.calculationSettingsField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property Attributes() As AttributeMapItem()
            Get
                Return Me.attributesField
            End Get
            Set(ByVal value As AttributeMapItem())
                Me.attributesField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("PriceMaps")> _
        Public Property PriceMaps() As PriceMap()
            Get
                Return Me.priceMapsField
            End Get
            Set(ByVal value As PriceMap())
                Me.priceMapsField = value
            End Set
        End Property

        '''<remarks/>
        Public Property SortOrder() As ULong
            Get
                Return Me.sortOrderField
            End Get
            Set(ByVal value As ULong)
                Me.sortOrderField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SortOrderSpecified() As Boolean
            Get
                Return Me.sortOrderFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sortOrderFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        Public Property Nature() As ProductNatureEnum
            Get
                Return Me.natureField
            End Get
            Set(ByVal value As ProductNatureEnum)
                Me.natureField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property NatureSpecified() As Boolean
            Get
                Return Me.natureFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.natureFieldSpecified = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Pairs a language code with a text; used for names and descriptions in several classes.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class LocalizedText

        ''' <summary>
        ''' LanguageCode is an enum without a Specified flag, so it is always written; when unset it
        ''' carries the zero value of the enum.
        ''' </summary>
        Private languageCodeField As LanguageCodeEnum

        Private textField As String

        '''<remarks/>
        Public Property LanguageCode() As LanguageCodeEnum
            Get
                Return Me.languageCodeField
            End Get
            Set(ByVal value As LanguageCodeEnum)
                Me.languageCodeField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Text() As String
            Get
                Return Me.textField
            End Get
            Set(ByVal value As String)
                Me.textField = value
            End Set
        End Property

        ''' <summary>
        ''' Convenience constructor. Declaring it removes the implicit default constructor, so the
        ''' parameterless one below is kept for XmlSerializer, which needs it to create instances
        ''' while reading.
        ''' </summary>
        Public Sub New(ByVal languageCode As LanguageCodeEnum, ByVal text As String)
            Me.languageCodeField = languageCode
            Me.textField = text
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' One calculation rule for a consumer/price category pair.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class CalculationSetting

        Private consumerCategoryIdField As String

        Private priceCategoryIdField As String

        Private calculationRuleField As CalculationCodeEnum

        ''' <summary>
        ''' CalculationRule is an enum value type; it is written only when this flag is True, and
        ''' deserialization sets the flag when the element is present.
        ''' </summary>
        Private calculationRuleFieldSpecified As Boolean

        '''<remarks/>
        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property

        '''<remarks/>
        Public Property CalculationRule() As CalculationCodeEnum
            Get
                Return Me.calculationRuleField
            End Get
            Set(ByVal value As CalculationCodeEnum)
                Me.calculationRuleField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property CalculationRuleSpecified() As Boolean
            Get
                Return Me.calculationRuleFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.calculationRuleFieldSpecified = value
            End Set
        End Property

        ''' <summary>
        ''' Sets both category ids to empty strings rather than Nothing, so serializing such an
        ''' instance writes empty ConsumerCategoryId and PriceCategoryId elements instead of
        ''' omitting them.
        ''' </summary>
        Public Sub New(ByVal CalculationRule As CalculationCodeEnum)
            ConsumerCategoryId = ""
            PriceCategoryId = ""
            Me.CalculationRule = CalculationRule
        End Sub

        ''' <summary>
        ''' Parameterless constructor that XmlSerializer needs alongside the rule constructor.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' One entry of the attribute map of a product: Key selects a consumer and price category pair,
    ''' and Value wraps the Attribute that applies to it. The members are auto-implemented
    ''' properties, so they start as Nothing unless the two-argument constructor is used.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AttributeMapItem
 
        '''<remarks/>
        Public Property Key() As AttributeMapItemKey
        '''<remarks/>
        Public Property Value() As AttributeMapItemValue
        '''<remarks/>
        Public Sub New(ByVal key As AttributeMapItemKey, ByVal value As AttributeMapItemValue)
            ' Holds the given key and value instances themselves, so later changes to those
            ' objects show through this entry.
            Me.Key = key
            Me.Value = value
        End Sub
        '''<remarks/>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Map key made of a consumer category id and a price category id; Equals is not overridden, so
    ''' two keys with the same ids are still distinct objects when compared.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AttributeMapItemKey

        Private consumerCategoryIdField As String
        Private priceCategoryIdField As String

        '''<remarks/>
        Public Property ConsumerCategoryId() As String
            Get
                Return Me.consumerCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.consumerCategoryIdField = value
            End Set
        End Property

        '''<remarks/>
        Public Property PriceCategoryId() As String
            Get
                Return Me.priceCategoryIdField
            End Get
            Set(ByVal value As String)
                Me.priceCategoryIdField = value
            End Set
        End Property

        '''<remarks/>
        Public Sub New(ByVal ConsumerCategoryId As String, ByVal PriceCategoryId As String)
            ' Me is required because the parameters share the property names; without it each
            ' parameter would be assigned to itself.
            Me.ConsumerCategoryId = ConsumerCategoryId
            Me.PriceCategoryId = PriceCategoryId
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Holds a single Attribute and adds one element level around it in the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Class AttributeMapItemValue
  
        '''<remarks/>
        Public Property Attribute() As Attribute

        '''<remarks/>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Typed attribute definition: identified by AttributeTypeId and Key, with a localized name, a
    ''' polymorphic Value and ordering data.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Attribute

        Private attributeTypeIdField As String

        Private nameField() As LocalizedText

        Private keyField As String

        ''' <summary>
        ''' Declared as the abstract AttributeValue, so the concrete subclass decides the xsi:type
        ''' written for Value.
        ''' </summary>
        Private valueField As AttributeValue

        ''' <summary>
        ''' IsVariable and Category have no Specified companions, so they are always written, with
        ''' False and the enum zero value as defaults.
        ''' </summary>
        Private isVariableField As Boolean

        Private categoryField As AttributeCategoryEnum

        Private metaInfoField As String

        ''' <summary>
        ''' Same Specified rule as Product.SortOrder: the value is written only when
        ''' SortOrderSpecified is True.
        ''' </summary>
        Private sortOrderField As ULong

        Private sortOrderFieldSpecified As Boolean

        '''<remarks/>
        Public Property AttributeTypeId() As String
            Get
                Return Me.attributeTypeIdField
            End Get
            Set(ByVal value As String)
                Me.attributeTypeIdField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlArrayItemAttribute(IsNullable:=False)> _
        Public Property Name() As LocalizedText()
            Get
                Return Me.nameField
            End Get
            Set(ByVal value As LocalizedText())
                Me.nameField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Key() As String
            Get
                Return Me.keyField
            End Get
            Set(ByVal value As String)
                Me.keyField = value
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

        '''<remarks/>
        Public Property IsVariable() As Boolean
            Get
                Return Me.isVariableField
            End Get
            Set(ByVal value As Boolean)
                Me.isVariableField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Category() As AttributeCategoryEnum
            Get
                Return Me.categoryField
            End Get
            Set(ByVal value As AttributeCategoryEnum)
                Me.categoryField = value
            End Set
        End Property

        '''<remarks/>
        Public Property MetaInfo() As String
            Get
                Return Me.metaInfoField
            End Get
            Set(ByVal value As String)
                Me.metaInfoField = value
            End Set
        End Property

        '''<remarks/>
        Public Property SortOrder() As ULong
            Get
                Return Me.sortOrderField
            End Get
            Set(ByVal value As ULong)
                Me.sortOrderField = value
            End Set
        End Property

        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()> _
        Public Property SortOrderSpecified() As Boolean
            Get
                Return Me.sortOrderFieldSpecified
            End Get
            Set(ByVal value As Boolean)
                Me.sortOrderFieldSpecified = value
            End Set
        End Property

        '''<remarks/>
        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Abstract base for typed attribute values. XmlInclude lists every subclass the serializer may
    ''' meet in the Value of an Attribute; a new subclass missing from this list makes serialization
    ''' of such a value fail with an InvalidOperationException.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common"), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(DateTimeAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(ImageAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(BinaryAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(LongAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(IntAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(StringAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(DecimalAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(BooleanAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(DateAttributeValue)), _
    System.Xml.Serialization.XmlIncludeAttribute(GetType(UnsignedLongAttributeValue))> _
    Public MustInherit Class AttributeValue
    End Class


    ''' <summary>
    ''' Boolean value; the value constructor and the parameterless constructor both exist, so it can
    ''' be built directly and can still be created by XmlSerializer.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class BooleanAttributeValue
        Inherits AttributeValue

        Private valueField As Boolean

        '''<remarks/>
        Public Property Value() As Boolean
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Boolean)
                Me.valueField = value
            End Set
        End Property

        Public Sub New(ByVal _value As Boolean)
            MyBase.New()
            valueField = _value
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Full date-and-time value written as an XML dateTime; it has no explicit constructor, so it
    ''' keeps the implicit public parameterless one.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class DateTimeAttributeValue
        Inherits AttributeValue

        Private valueField As Date

        '''<remarks/>
        Public Property Value() As Date
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Date)
                Me.valueField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' DataType date makes XmlSerializer write only the date part, so any time of day in Value is
    ''' dropped on output and reads back as midnight.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class DateAttributeValue
        Inherits AttributeValue

        Private valueField As Date

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="date")> _
        Public Property Value() As Date
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Date)
                Me.valueField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Unsigned 64-bit value, so negative numbers cannot be stored; LongAttributeValue holds the
    ''' signed 64-bit range.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class UnsignedLongAttributeValue
        Inherits AttributeValue

        Private valueField As ULong

        '''<remarks/>
        Public Property Value() As ULong
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As ULong)
                Me.valueField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Signed 64-bit value with only the implicit parameterless constructor.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class LongAttributeValue
        Inherits AttributeValue

        Private valueField As Long

        '''<remarks/>
        Public Property Value() As Long
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Long)
                Me.valueField = value
            End Set
        End Property
    End Class


    ''' <summary>
    ''' Decimal value with a value constructor and the parameterless constructor that XmlSerializer
    ''' needs.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class DecimalAttributeValue
        Inherits AttributeValue

        Private valueField As Decimal

        '''<remarks/>
        Public Property Value() As Decimal
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Decimal)
                Me.valueField = value
            End Set
        End Property

        Public Sub New(ByVal _value As Decimal)
            MyBase.New()
            valueField = _value
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' 32-bit Integer value; larger magnitudes fit in LongAttributeValue or
    ''' UnsignedLongAttributeValue.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class IntAttributeValue
        Inherits AttributeValue

        Private valueField As Integer

        '''<remarks/>
        Public Property Value() As Integer
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As Integer)
                Me.valueField = value
            End Set
        End Property

        Public Sub New(ByVal _value As Integer)
            MyBase.New()
            valueField = _value
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' String value; Nothing leaves the Value element out of the XML.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class StringAttributeValue
        Inherits AttributeValue

        Private valueField As String

        '''<remarks/>
        Public Property Value() As String
            Get
                Return Me.valueField
            End Get
            Set(ByVal value As String)
                Me.valueField = value
            End Set
        End Property

        Public Sub New(ByVal _value As String)
            MyBase.New()
            valueField = _value
        End Sub

        Public Sub New()
            MyBase.New()
        End Sub
    End Class


    ''' <summary>
    ''' Raw bytes plus a MIME type string. Value is written as base64 text, so the XML grows by
    ''' about a third over the byte count; for example, 300 bytes become 400 base64 characters.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
    System.SerializableAttribute(), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code"), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class BinaryAttributeValue
        Inherits AttributeValue

        Private valueField() As Byte

        ''' <summary>
        ''' Mimetype is stored as given, and nothing here ties it to the byte content.
        ''' </summary>
        Private mimetypeField As String

        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(DataType:="base64Binary")> _
        Public Property Value() As Byte()
            Get
                Return Me.valueField
            End Get
            Set(ByVal value() As Byte)
                Me.valueField = value
            End Set
        End Property

        '''<remarks/>
        Public Property Mimetype() As String
            Get
                Return Me.mimetypeField
            End Get
            Set(ByVal value As String)
                Me.mimetypeField = value
            End Set
        End Property
    End Class

#End Region
End Namespace
