''' <summary>
''' A permission found on a data carrier (ACSkiPermission), with what the access control knows of
''' it: its ticket, issuer, domain, dates, last use and status.
''' </summary>
Public Class PermissionView
    Public Enum StatusCodeEnum
        OK = 0
        ''' <summary>The access control doesn't know the permission's validity.</summary>
        KO = 1
        Blocked = 2
    End Enum

    ''' <summary>A name and value the reader shows for a permission (its credit).</summary>
    Public Class DisplayProperty
        Public ReadOnly Name As String
        Public ReadOnly Value As String

        Public Sub New(ByVal Name As String, ByVal Value As String)
            Me.Name = Name
            Me.Value = Value
        End Sub
    End Class

    ''' <summary>The permission id "ctnr_vct_skt".</summary>
    Public Id As String = ""
    ''' <summary>Its permission serial number (GGSDControl.MakePSNR).</summary>
    Public AccessControlPermId As String = ""
    Public Label As String = ""
    Public StatusCode As StatusCodeEnum
    Public StatusMsg As String = ""
    Public TicketCompanyCode As String = ""
    Public TicketCode As String = ""
    Public TicketUsage As Short
    ''' <summary>The tickets of a permission that stands for several; Nothing here (one ticket a permission).</summary>
    Public TicketCodes As String()
    Public IssuerG7CompanyCode As String = ""
    Public IssuerControlId As Integer
    Public IssuerCompanyLabel As String = ""
    Public DomainNumber As Integer
    Public IsKnownStartValididityDate As Boolean
    Public StartValididityDate As Date
    Public EndValidityDate As Date
    Public IsCapableLastUse As Boolean = True
    Public IsAlreadyUsed As Boolean
    Public LastUseDate As Date
    Public IsDeposit As Boolean
    Private mvarCredit As GACSkiCredit
    Private mvarValidityLabel As String = ""

    ''' <summary>Valid on that day: status OK and the day within its dates.</summary>
    Public Overridable Function IsValid(ByVal Day As Date) As Boolean
        If StatusCode <> StatusCodeEnum.OK Then Return False
        If IsKnownStartValididityDate AndAlso Day.Date < StartValididityDate.Date Then Return False
        Return Day.Date <= EndValidityDate.Date
    End Function

    Public Overridable Function IsValidNow(ByVal Moment As Date) As Boolean
        Return IsValid(Moment)
    End Function

    ''' <summary>The credit of its validity (units left), or Nothing for a permission without one.</summary>
    Public Overridable Function GetDisplayProperties() As DisplayProperty()
        If mvarCredit Is Nothing Then Return Nothing
        Return {New DisplayProperty(mvarValidityLabel, mvarCredit.SDNumberOfUnit & " " & mvarCredit.SDRefUnit.ToString().ToLowerInvariant())}
    End Function

    Friend Shared Function FromRow(ByVal rs As GMDBResultSet, ByVal Carrier As DataCarrierIdView) As PermissionView
        Dim customer As New GACSkiCustomerType
        Dim validity As New GACSkiValidity
        customer.Find(CInt(rs.rdoColumns("SDCustomerType").Value))
        Dim known As Boolean = validity.Find(CInt(rs.rdoColumns("SDValidity").Value))
        Dim view As PermissionView = NewView(CInt(rs.rdoColumns("SDCustomerType").Value), validity, Carrier)
        With view
            .Id = GBString.ConvertFromSQL(rs.rdoColumns("PermissionId").Value)
            .AccessControlPermId = New GSDGlobal().GGSDC.MakePSNR(.Id, Carrier.ToString())
            .TicketCompanyCode = GBString.ConvertFromSQL(rs.rdoColumns("CompanyCode").Value)
            .IssuerG7CompanyCode = .TicketCompanyCode
            .TicketCode = GBString.ConvertFromSQL(rs.rdoColumns("TicketCode").Value)
            .TicketUsage = CShort(rs.rdoColumns("TicketUsage").Value)
            .IsKnownStartValididityDate = Not IsDBNull(rs.rdoColumns("StartValidityDate").Value)
            If .IsKnownStartValididityDate Then .StartValididityDate = CDate(rs.rdoColumns("StartValidityDate").Value)
            .EndValidityDate = CDate(rs.rdoColumns("EndValidityDate").Value)
            .IsAlreadyUsed = Not IsDBNull(rs.rdoColumns("LastUseDate").Value)
            If .IsAlreadyUsed Then .LastUseDate = CDate(rs.rdoColumns("LastUseDate").Value)
            .IsDeposit = CInt(rs.rdoColumns("IsDeposit").Value) <> 0
            Integer.TryParse(.Id.Split("_"c)(0), .IssuerControlId)
            Dim domain As New GACSkiDomain
            If domain.FindByCompanyID(.IssuerControlId) Then .IssuerCompanyLabel = domain.SDLabel

            If known Then
                .Label = Trim(customer.SDLabel.Value & " " & validity.SDLabel.Value)
                .DomainNumber = validity.SDDomainCode
                view.mvarValidityLabel = validity.SDLabel.Value
                view.mvarCredit = GACSkiCredit.OfValidity(validity)
            Else
                .Label = .TicketCode
                .StatusCode = StatusCodeEnum.KO
                .StatusMsg = "Unknown validity"
            End If
        End With
        Return view
    End Function

    ''' <summary>
    ''' A permission of its kind: the SD370 access control's classes (GACSki370.GPermissionSki370.Create,
    ''' loaded by name from the program's folder, as GD.Init loads its components); a plain view without them.
    ''' </summary>
    Private Shared Function NewView(ByVal CustomerType As Integer, ByVal Validity As GACSkiValidity, ByVal Carrier As DataCarrierIdView) As PermissionView
        Dim kind As Type = If(GAccessControl.CurrentAccessControlType = GAccessControl.AccessControlTypeEnum.IDENTNET370, Type.GetType("GACSki370.GPermissionSki370, GACSki370"), Nothing)
        If kind Is Nothing Then Return New PermissionView
        Return CType(kind.GetMethod("Create").Invoke(Nothing, New Object() {CustomerType, Validity, Carrier}), PermissionView)
    End Function
End Class
