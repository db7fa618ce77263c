' The enumerations of the DTA contract (v9_1) that the contract classes use and that the
' repository lacks. Their lists of values are not in the repository: each holds the value 0, which
' the serializer writes for a member never set, and NoOptionalMandatoryEnum the three values its
' name gives (the TicketProduct constructor sets no). Values are written by name.
Namespace GDTACommon


    ''' <summary>
    ''' LanguageCodeEnum and the four enumerations after it carry the common namespace as their XML
    ''' type namespace, while every enumeration from CalculationCodeEnum to the end carries the
    ''' catalog namespace, so moving one between the blocks changes the XML type name the serializer
    ''' gives it.
    ''' </summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Enum LanguageCodeEnum
        ''' <summary>
        ''' With de as its only member, a field of this type can hold nothing else, and reading a
        ''' document that names another code fails, since the XmlSerializer accepts only names it
        ''' finds among the members.
        ''' </summary>
        de
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Enum AttributeCategoryEnum
        General
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Enum CurrencyCodeEnum
        CHF
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Enum ImageTypeEnum
        jpeg
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Enum ValueUnitEnum
        Minute
    End Enum

    ''' <summary>
    ''' The catalog block starts here; like the common ones above, each of these enumerations except
    ''' NoOptionalMandatoryEnum has one member, and that member is value 0.
    ''' </summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum CalculationCodeEnum
        Standard
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum CalculationModeEnum
        Standard
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum ProductNatureEnum
        Ticket
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum AdditionalProductUsageEnum
        Validation
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TicketMediaTypeEnum
        Paper
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum PrintMaskUsageEnum
        Ticket
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum NoOptionalMandatoryEnum
        ''' <summary>
        ''' The members take 0, 1 and 2 in the order listed, so a field of this type that was never
        ''' assigned holds no, and reordering these lines would change which name that default
        ''' writes.
        ''' </summary>
        no
        ''' <summary>
        ''' The brackets are needed because Optional is a Visual Basic keyword; they are not part of
        ''' the member's name, so the serializer writes and reads it as optional.
        ''' </summary>
        [optional]
        ''' <summary>
        ''' mandatory is value 2, the last of the three, and like the others is written as its name,
        ''' never as that number.
        ''' </summary>
        mandatory
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum ValidationTypeEnum
        Time
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum PriceTypeEnum
        Fixed
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum StringAlignmentEnum
        ''' <summary>
        ''' Near is value 0 here only; this is its own type, and no value of it converts to the
        ''' System.Drawing alignment of the same name without a mapping.
        ''' </summary>
        Near
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum StringFormatFlagEnum
        NoWrap
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TextPlaceHolderEnum
        ProductName
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TextPrintItemConditionEnum
        Always
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum BitmapPlaceHolderEnum
        Photo
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum FontStyleEnum
        Regular
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum GraphicsUnitEnum
        Millimeter
    End Enum

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/catalog")> _
    Public Enum TicketEraseModeEnum
        ''' <summary>
        ''' None is value 0 and the one value this type can hold, so an erase mode that was never
        ''' assigned reads as None.
        ''' </summary>
        None
    End Enum

End Namespace
