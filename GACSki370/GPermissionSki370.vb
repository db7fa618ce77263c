''' <summary>
''' A permission of the SD370 access control (IDENTNET370): its customer type and validity. GSDControl
''' makes each permission it reads with Create, of the class of its kind.
''' </summary>
Public Class GPermissionSki370
    Inherits PermissionView

    Public ACSkiCustomerType_SDInternalRef As Integer
    Public ACSkiValidity_SDInternalRef As Integer
    Protected Validity As GACSkiValidity

    ''' <summary>
    ''' A barcode ticket's permission is a GPermissionOcc; a keycard's follows its validity's law of
    ''' control: none, a time (GPermissionSkiTime); days or hours, a limited pass (GPermissionSkiLimited);
    ''' sections (GPermissionSkiSections); several pools (GPermissionSkiAreaLimited); points, a GPermissionSkiKC.
    ''' </summary>
    Public Shared Function Create(ByVal CustomerType As Integer, ByVal Validity As GACSkiValidity, ByVal Carrier As DataCarrierIdView) As PermissionView
        Dim permission As GPermissionSki370
        If Carrier.ChipId = GDevice.GDeclaration.EChipType.eInvisibleInterleaved2Of5 Then
            permission = New GPermissionOcc
        Else
            Select Case Validity.SDLawControl
                Case GDeclaration.ELawControl.NONE : permission = New GPermissionSkiTime
                Case GDeclaration.ELawControl.HOUR_CREDIT, GDeclaration.ELawControl.TIME_CREDIT, GDeclaration.ELawControl.NO_CONS_TIME_CREDIT : permission = New GPermissionSkiLimited
                Case GDeclaration.ELawControl.SECTION_CREDIT : permission = New GPermissionSkiSections
                Case GDeclaration.ELawControl.MULTI_CREDIT : permission = New GPermissionSkiAreaLimited
                Case Else : permission = New GPermissionSkiKC
            End Select
        End If
        permission.ACSkiCustomerType_SDInternalRef = CustomerType
        permission.ACSkiValidity_SDInternalRef = Validity.SDInternalRef
        permission.Validity = Validity
        Return permission
    End Function

    ''' <summary>What the permission has left, by name (ACSkiPermissionCounter).</summary>
    Protected Function Counters() As List(Of KeyValuePair(Of String, Integer))
        Dim result As New List(Of KeyValuePair(Of String, Integer))
        Dim rs As GBasic.GMDBResultSet = Nothing
        If Not New GSDGlobal().GGSDC.Query("SELECT SDName, SDCounter FROM ACSkiPermissionCounter WHERE PermissionId = @p0 ORDER BY SDName", rs, Id) Then Return result
        Do While Not rs.EOF
            result.Add(New KeyValuePair(Of String, Integer)(GBasic.GBString.ConvertFromSQL(rs.rdoColumns("SDName").Value), CInt(rs.rdoColumns("SDCounter").Value)))
            rs.MoveNext()
        Loop
        rs.Close()
        Return result
    End Function
End Class

''' <summary>A permission on a keycard.</summary>
Public Class GPermissionSkiKC
    Inherits GPermissionSki370

    ''' <summary>The unit of its time: 2 hours, when it starts and ends on the same day at other times than midnight; else 3 days.</summary>
    Public ReadOnly Property TimeType() As Integer
        Get
            If IsKnownStartValididityDate AndAlso StartValididityDate.Date = EndValidityDate.Date AndAlso EndValidityDate > StartValididityDate Then Return 2
            Return 3
        End Get
    End Property

    ''' <summary>Its time in that unit: 4 for 09:30 to 13:30, 1 for one day.</summary>
    Public ReadOnly Property TimeValue() As Integer
        Get
            If TimeType = 2 Then Return CInt(EndValidityDate.Subtract(StartValididityDate).TotalHours)
            If Not IsKnownStartValididityDate Then Return 1
            Return EndValidityDate.Date.Subtract(StartValididityDate.Date).Days + 1
        End Get
    End Property

    Public Function IsUsedThisDay(ByVal Day As Date) As Boolean
        Return IsAlreadyUsed AndAlso LastUseDate.Date = Day.Date
    End Function
End Class

''' <summary>A keycard permission for a time (a day, some hours) from its issue.</summary>
Public Class GPermissionSkiTime
    Inherits GPermissionSkiKC

    Public ReadOnly Property IssueTimeHour() As Integer
        Get
            Return StartValididityDate.Hour
        End Get
    End Property

    Public ReadOnly Property IssueTimeMinute() As Integer
        Get
            Return StartValididityDate.Minute
        End Get
    End Property
End Class

''' <summary>A keycard pass of so many days (and, with an hour credit, so many hours a day) within its dates.</summary>
Public Class GPermissionSkiLimited
    Inherits GPermissionSkiKC

    ''' <summary>The days left: its counter, or its whole credit while it has none.</summary>
    Public ReadOnly Property RemainingDays() As Integer
        Get
            Dim left As List(Of KeyValuePair(Of String, Integer)) = Counters()
            If left.Count > 0 Then Return left(0).Value
            Dim credit As GACSkiCredit = GACSkiCredit.OfValidity(Validity)
            Return If(credit Is Nothing, 0, credit.SDNumberOfUnit)
        End Get
    End Property

    ''' <summary>The hours a day of an hour credit; 0 for another.</summary>
    Public ReadOnly Property SDHourByDay() As Integer
        Get
            Dim credit As New GACSkiHourCredit
            If Validity.SDLawControl <> GDeclaration.ELawControl.HOUR_CREDIT OrElse Not credit.Find(ACSkiValidity_SDInternalRef) Then Return 0
            Return credit.SDNumberOfUnit
        End Get
    End Property

    ''' <summary>The first entry of its day of use, in steps of 10 minutes from midnight (the access control keeps one use a permission: its last).</summary>
    Public ReadOnly Property FirstEntry() As Integer
        Get
            Return CInt(LastUseDate.TimeOfDay.TotalMinutes) \ 10
        End Get
    End Property
End Class

''' <summary>A keycard permission of passages in sections of the ski area.</summary>
Public Class GPermissionSkiSections
    Inherits GPermissionSkiKC

    Public Class DataSection
        Public SectionName As String
        Public Counter As Integer
    End Class

    Public ReadOnly Property Sections() As List(Of DataSection)
        Get
            Dim result As New List(Of DataSection)
            For Each c As KeyValuePair(Of String, Integer) In Counters()
                result.Add(New DataSection With {.SectionName = c.Key, .Counter = c.Value})
            Next
            Return result
        End Get
    End Property
End Class

''' <summary>A keycard permission of days in several pools (areas) of the ski area.</summary>
Public Class GPermissionSkiAreaLimited
    Inherits GPermissionSkiKC

    Public Class DataSkiAreaLimited
        Public PoolName As String
        Public Days As Integer
    End Class

    Public ReadOnly Property Areas() As List(Of DataSkiAreaLimited)
        Get
            Dim result As New List(Of DataSkiAreaLimited)
            For Each c As KeyValuePair(Of String, Integer) In Counters()
                result.Add(New DataSkiAreaLimited With {.PoolName = c.Key, .Days = c.Value})
            Next
            Return result
        End Get
    End Property
End Class

''' <summary>A permission on a barcode ticket (no keycard).</summary>
Public Class GPermissionOcc
    Inherits GPermissionSki370
End Class
