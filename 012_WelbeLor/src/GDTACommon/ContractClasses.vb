' The classes of the DTA contract (v9_1) that the contract classes use and that the repository
' lacks. No file reads or sets a member of theirs, and their members are not in the repository:
' each is written with its XML namespace and its place in the type tree (the XmlInclude list of
' TimePeriod), and inherits what its base holds. Identification holds the member that the DTA
' contractor service (025) reads.
Namespace GDTACommon


    ''' <summary>An entry of the consumer, product and price category lists of the catalog.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Category
    End Class

    ''' <summary>An entry of the validity category list of the catalog.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class ValidityCategory
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class TimeRange
        Inherits TimePeriod
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class AndTimePeriodNode
        Inherits TimePeriod
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class OrTimePeriodNode
        Inherits TimePeriod
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class NotTimePeriodNode
        Inherits TimePeriod
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public MustInherit Class TimePeriodSeriesBase
        Inherits TimePeriod
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class DailyTimePeriodSeries
        Inherits TimePeriodSeriesBase
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class WeekdayTimePeriodSeries
        Inherits TimePeriodSeriesBase
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class MonthlyTimePeriodSeries
        Inherits TimePeriodSeriesBase
    End Class

    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class YearlyTimePeriodSeries
        Inherits TimePeriodSeriesBase
    End Class

    ''' <summary>A data carrier (ticket, card) that a ticket item is booked on or that is blocked.</summary>
    <System.SerializableAttribute(), _
    System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.torvozo.com/contractor/dtaservice/v9_1/common")> _
    Public Class Identification
        ''' <summary>The data carrier as the suite writes it, "chip-serial" (e.g. 3-0012345678).</summary>
        Public Property SerialNumber As String
    End Class

End Namespace
