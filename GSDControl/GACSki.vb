''' <summary>A domain of the ski area (ACSkiDomain), found by its number or by its operator's company id.</summary>
Public Class GACSkiDomain
    ''' <summary>
    ''' Load fills these fields only when a row is found; after a failed lookup they keep their
    ''' earlier values.
    ''' </summary>
    Public SDDomainCode As Integer
    Public SDCompanyID As Integer
    Public CompanyCode As String = ""
    Public SDLabel As String = ""

    Public Function Find(ByVal DomainCode As Short) As Boolean
        Return Load("SDDomainCode", DomainCode)
    End Function

    Public Function FindByCompanyID(ByVal CompanyID As Integer) As Boolean
        Return Load("SDCompanyID", CompanyID)
    End Function

    ''' <summary>The domain of a company of the suite.</summary>
    Friend Function FindByCompanyCode(ByVal Code As String) As Boolean
        Return Load("CompanyCode", Code)
    End Function

    Private Function Load(ByVal column As String, ByVal value As Object) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not New GSDGlobal().GGSDC.Query("SELECT SDDomainCode, SDCompanyID, CompanyCode, SDLabel FROM ACSkiDomain WHERE " & column & " = @p0", rs, value) OrElse rs.EOF Then Return False
        SDDomainCode = CInt(rs.rdoColumns("SDDomainCode").Value)
        SDCompanyID = CInt(rs.rdoColumns("SDCompanyID").Value)
        CompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)
        SDLabel = GBString.ConvertFromSQL(rs.rdoColumns("SDLabel").Value)
        rs.Close()
        Return True
    End Function
End Class

''' <summary>A customer type of the access control (ACSkiCustomerType).</summary>
Public Class GACSkiCustomerType
    Public SDInternalRef As Integer
    ''' <summary>
    ''' SDLabel is a GBString object whose Value Find overwrites. Any reference to it held elsewhere
    ''' sees the new label.
    ''' </summary>
    Public SDLabel As New GBString

    Public Function Find(ByVal InternalRef As Integer) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not New GSDGlobal().GGSDC.Query("SELECT SDLabel FROM ACSkiCustomerType WHERE SDInternalRef = @p0", rs, InternalRef) OrElse rs.EOF Then Return False
        ' SDInternalRef is set only after a row is found, so it is still 0 on a new object whose
        ' Find failed.
        SDInternalRef = InternalRef
        SDLabel.Value = GBString.ConvertFromSQL(rs.rdoColumns("SDLabel").Value)
        rs.Close()
        Return True
    End Function
End Class

''' <summary>A validity of the access control (ACSkiValidity): its domain and how it is controlled.</summary>
Public Class GACSkiValidity
    Public SDInternalRef As Integer
    Public SDLabel As New GBString
    Public SDDomainCode As Integer
    Public SDLawControl As GDeclaration.ELawControl

    Public Function Find(ByVal InternalRef As Integer) As Boolean
        Dim rs As GMDBResultSet = Nothing
        If Not New GSDGlobal().GGSDC.Query("SELECT SDLabel, SDDomainCode, SDLawControl FROM ACSkiValidity WHERE SDInternalRef = @p0", rs, InternalRef) OrElse rs.EOF Then Return False
        SDInternalRef = InternalRef
        SDLabel.Value = GBString.ConvertFromSQL(rs.rdoColumns("SDLabel").Value)
        SDDomainCode = CInt(rs.rdoColumns("SDDomainCode").Value)
        ' SDLawControl is stored as an integer and cast to ELawControl. OfValidity uses it to pick
        ' which credit class to load.
        SDLawControl = CType(CInt(rs.rdoColumns("SDLawControl").Value), GDeclaration.ELawControl)
        rs.Close()
        Return True
    End Function
End Class

''' <summary>
''' The credit of a validity (ACSkiCredit): so many units of a kind. Each law of control has its
''' class; Find looks for the validity's credit under that law.
''' </summary>
Public MustInherit Class GACSkiCredit
    Private ReadOnly mvarLaw As GDeclaration.ELawControl
    Public SDRefUnit As GDeclaration.ESDRefUnit
    Public SDNumberOfUnit As Integer

    Protected Sub New(ByVal Law As GDeclaration.ELawControl)
        mvarLaw = Law
    End Sub

    Public Function Find(ByVal ValidityRef As Integer) As Boolean
        Dim rs As GMDBResultSet = Nothing
        ' Find returns False when the query fails or no credit row exists for this law and
        ' validity; the unit fields then keep their earlier values.
        If Not New GSDGlobal().GGSDC.Query("SELECT SDRefUnit, SDNumberOfUnit FROM ACSkiCredit WHERE SDLawControl = @p0 AND SDInternalRef = @p1", rs, CInt(mvarLaw), ValidityRef) OrElse rs.EOF Then Return False
        SDRefUnit = CType(CInt(rs.rdoColumns("SDRefUnit").Value), GDeclaration.ESDRefUnit)
        SDNumberOfUnit = CInt(rs.rdoColumns("SDNumberOfUnit").Value)
        rs.Close()
        Return True
    End Function

    ''' <summary>The credit of a validity under its own law; Nothing when it has none.</summary>
    Friend Shared Function OfValidity(ByVal Validity As GACSkiValidity) As GACSkiCredit
        Dim credit As GACSkiCredit
        ' For example, a validity with SDLawControl TIME_CREDIT and SDInternalRef 42 gets a
        ' GACSkiTimeCredit, whose Find looks for law TIME_CREDIT and ref 42. A law outside the six
        ' listed returns Nothing without any query.
        Select Case Validity.SDLawControl
            Case GDeclaration.ELawControl.HOUR_CREDIT : credit = New GACSkiHourCredit
            Case GDeclaration.ELawControl.TIME_CREDIT : credit = New GACSkiTimeCredit
            Case GDeclaration.ELawControl.NO_CONS_TIME_CREDIT : credit = New GACSkiNoConsTimeCredit
            Case GDeclaration.ELawControl.POINT_CREDIT : credit = New GACSkiPointCredit
            Case GDeclaration.ELawControl.SECTION_CREDIT : credit = New GACSkiSectionCredit
            Case GDeclaration.ELawControl.MULTI_CREDIT : credit = New GACSkiMultiCredit
            Case Else : Return Nothing
        End Select
        ' The new credit is returned only when its row was found; otherwise the result is Nothing.
        Return If(credit.Find(Validity.SDInternalRef), credit, Nothing)
    End Function
End Class

''' <summary>
''' Each subclass only passes its law to the base constructor; all lookup logic is in GACSkiCredit.
''' </summary>
Public Class GACSkiHourCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.HOUR_CREDIT)
    End Sub
End Class

Public Class GACSkiTimeCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.TIME_CREDIT)
    End Sub
End Class

Public Class GACSkiNoConsTimeCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.NO_CONS_TIME_CREDIT)
    End Sub
End Class

Public Class GACSkiPointCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.POINT_CREDIT)
    End Sub
End Class

Public Class GACSkiSectionCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.SECTION_CREDIT)
    End Sub
End Class

Public Class GACSkiMultiCredit
    Inherits GACSkiCredit
    Public Sub New()
        MyBase.New(GDeclaration.ELawControl.MULTI_CREDIT)
    End Sub
End Class

''' <summary>A keycard (chip id and serial number) and whether the access control blocks it today.</summary>
Public Class GACSkiBlockKeycard
    ''' <summary>
    ''' Set SDChid and SDSerialNumber before calling IsKeycardBlocked; both are matched exactly in
    ''' its query.
    ''' </summary>
    Public SDChid As Integer
    Public SDSerialNumber As New GBString

    Public Function IsKeycardBlocked() As Boolean
        Dim rs As GMDBResultSet = Nothing
        ' StartDate is compared with Now, which includes the time, and EndDate with Today, which
        ' is date only. A block whose EndDate is today therefore holds for the whole day, and a
        ' NULL EndDate never ends. A failed query reads as not blocked.
        If Not New GSDGlobal().GGSDC.Query("SELECT SDChid FROM ACSkiBlockKeycard WHERE SDChid = @p0 AND SDSerialNumber = @p1 AND StartDate <= @p2 AND (EndDate IS NULL OR EndDate >= @p3)", rs, SDChid, SDSerialNumber.Value, Now, Today) Then Return False
        ' A single matching row is enough for the card to count as blocked.
        Dim blocked As Boolean = Not rs.EOF
        rs.Close()
        Return blocked
    End Function
End Class

''' <summary>The chip types the access control reads (SupportedChipType).</summary>
Public Class GSupportedChipType
    ''' <summary>
    ''' The class holds no instance fields, so this one shared instance, created when the type is
    ''' first used, serves every caller through Proxy.
    ''' </summary>
    Private Shared ReadOnly mvarProxy As New GSupportedChipType

    Public Shared ReadOnly Property Proxy() As GSupportedChipType
        Get
            Return mvarProxy
        End Get
    End Property

    ''' <summary>Every chip type that one of the companies uses, once each.</summary>
    Public Function GetAllForAllCompanies() As GDevice.GDeclaration.EChipType()
        Dim rs As GMDBResultSet = Nothing
        Dim types As New List(Of GDevice.GDeclaration.EChipType)
        ' A failed query returns an empty array, the same result as a table with no rows. DISTINCT
        ' and ORDER BY give each chip type once, in ascending numeric order.
        If Not New GSDGlobal().GGSDC.Query("SELECT DISTINCT ChipType FROM SupportedChipType ORDER BY ChipType", rs) Then Return types.ToArray()
        Do While Not rs.EOF
            ' Each stored integer is cast to EChipType, so a number outside that enum is passed
            ' through as is.
            types.Add(CType(CInt(rs.rdoColumns("ChipType").Value), GDevice.GDeclaration.EChipType))
            rs.MoveNext()
        Loop
        rs.Close()
        Return types.ToArray()
    End Function
End Class
