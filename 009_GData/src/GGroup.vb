Option Strict Off
Option Explicit On

Imports GBasic.GDeclaration
Imports GBasic

Public Class GGroup

    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0      ' Champs obligatoires sans valeur
        EMandatoryCode
        EMandatoryLabel
        EMandatoryGroupTypeCode
        ELinkTicketCompanyCode
        ELinkTicketAutorisation
        ELinkTicketsExclusive
        EValidateCopyLinksExclusive
        EValidateCopyLinksCompanyCode
    End Enum

    Private Const MyDomain As EGDDomain = EGDDomain.EGDDGGroup

    Private mvarUpdateDate As New GBDate
    Private mvarInsertDate As New GBDate
    Private mvarCompanyCode As New GBString
    Private mvarCode As New GBString
    Private mvarLabel As New GBString
    Private mvarStatus As Byte
    Private mvarGroupType_Code As New GBString
    Private mvarExternalRef As New GBString

    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal GroupType As EGroupTypeCode) As GBasic.GItemList

        Dim Query As String

        Query = "SELECT CompanyCode,Code,Label"
        Query = Query & " FROM TGroup"
        Query = Query & " WHERE CompanyCode" & Company.ConfigCompanys.VBToSQLEgal
        Query = Query & " AND GroupType_Code" & GGlobal.GDI.GetGroupTypeCode(GroupType).VBtoSQLEgal
        Query = Query & " ORDER BY CompanyCode,Code"

        MakeItemList = GGData.MakeItemList(True, Company.IsOtherConfigSuppliers, Query, "Code", "CompanyCode", "Label")

    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal GroupType As EGroupTypeCode, ByVal WithSuppliers As Boolean) As GBasic.GItemList

        Dim Query As String

        Query = "SELECT CompanyCode,Code,Label"
        Query = Query & " FROM TGroup"
        Query = Query & " WHERE CompanyCode" & Company.ConfigCodeToSQLEgal(WithSuppliers)
        Query = Query & " AND GroupType_Code" & GGlobal.GDI.GetGroupTypeCode(GroupType).VBtoSQLEgal
        Query = Query & " ORDER BY CompanyCode,Code"

        MakeItemListWithoutCode = GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, Company.IsOtherConfigSuppliers, Query, "Code", "CompanyCode", _
                                                             "Label", False, 5)

    End Function
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
        End Set
    End Property

    Public Property GroupType_Code() As GBasic.GBString
        Get
            GroupType_Code = mvarGroupType_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarGroupType_Code = Value
        End Set
    End Property

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property


    Public Property Label() As GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property CompanyCode() As GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property


    '|--------------------------------------------------------------------------------------------------|
    '| Method : AddNew                                                                                  |
    '| Goal : Add a new group element in the list                                                       |
    '| Return : A boolean value which indicates the result of the operation                             |
    '| In : Group element to create                                                                     |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one :                                                                 |
    '| Procedures which are called by this one :                                                        |
    '           - GGroup.ValidateAddNew                                                                  |
    '           - GMTicketGroup.AddNewGroup                                                              |
    '|--------------------------------------------------------------------------------------------------|
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean

        AddNew = ValidateAddNew()
        If AddNew Then AddNew = GGlobal.MTicketGroup.AddNewGroup(Me, GCommit)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : Delete                                                                                  |
    '| Goal : Delete a Group element into database                                                      |
    '| Return : A boolean value which indicates the result of the operation                             |
    '| In : Group element to delete                                                                     |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one :                                                        |
    '           - GGroup.ValidateDelete                                                                  |
    '           - GMTicketGroup.DeleteGroup                                                              |
    '|--------------------------------------------------------------------------------------------------|
    Public Function Delete(ByVal GCommit As Boolean) As Boolean

        Delete = ValidateDelete()
        If Delete Then Delete = GGlobal.MTicketGroup.DeleteGroup(Me, GCommit)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : FindByExternalRef                                                                       |
    '| Goal : Find all Group linked by an external reference                                            |
    '| Return : A collection of group element                                                           |
    '| In : external reference                                                                          |
    '| Out : GBasic.GGenericCollection                                                                  |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one as Function :                                            |
    '           - GMTicketGroup.FindGroupByExternalRef                                                   |
    '|--------------------------------------------------------------------------------------------------|
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GGroup)

        Return GGlobal.MTicketGroup.FindGroupByExternalRef(ExternalRef)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : DeleteAllLink                                                                           |
    '| Goal : Detelete all ticket links with the group and the actual instance                          |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : an instance of group                                                                        |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one as Function :                                            |
    '           - GMTicketGroup.DeleteAllLinkGroup                                                       |
    '|--------------------------------------------------------------------------------------------------|
    Public Function DeleteAllLink(ByVal GCommit As Boolean) As Boolean

        DeleteAllLink = GGlobal.MTicketGroup.DeleteAllLinkGroup(Me, GCommit, "")

    End Function
    Public Function DeleteAllLink(ByVal GCommit As Boolean, ByVal OwnerCompanyCode As String) As Boolean

        DeleteAllLink = GGlobal.MTicketGroup.DeleteAllLinkGroup(Me, GCommit, OwnerCompanyCode)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : Update                                                                                  |
    '| Goal : Put up to date the Group element into database                                            |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : Group element to up to date                                                                 |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one :                                                        |
    '           - GGroup.ValidateUpdate                                                                  |
    '           - GMTicketGroup.UpdateGroup                                                              |
    '|--------------------------------------------------------------------------------------------------|
    Public Function Update(ByVal GCommit As Boolean) As Boolean

        Update = ValidateUpdate()
        If Update Then Update = GGlobal.MTicketGroup.UpdateGroup(Me, GCommit)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : CopyLinks                                                                               |
    '| Goal : Copy tickets links of instance group to an other group                                    |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : - a target group                                                                            |
    '        - a boolean value which gives the commit status                                            |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one as Function :                                            |
    '           - GGroup.ValidateCopyLinks                                                               |
    '           - GMTicketGroup.CopyLinks                                                                |
    '|--------------------------------------------------------------------------------------------------|
    Public Function CopyLinks(ByVal CopyGroup As GGroup, ByVal GCommit As Boolean) As Boolean

        CopyLinks = ValidateCopyLinks(CopyGroup)
        If CopyLinks Then CopyLinks = GGlobal.MTicketGroup.CopyLinks(Me, CopyGroup, GCommit, "")

    End Function
    Public Function CopyLinks(ByVal CopyGroup As GGroup, ByVal GCommit As Boolean, ByVal OwnerCompanyCode As String) As Boolean

        CopyLinks = ValidateCopyLinks(CopyGroup)
        If CopyLinks Then CopyLinks = GGlobal.MTicketGroup.CopyLinks(Me, CopyGroup, GCommit, OwnerCompanyCode)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : LinkTicket                                                                              |
    '| Goal : link a ticket with a group                                                                |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : - ticket instance to link                                                                   |
    '        - a boolean value which gives the commit status                                            |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one : none                                                            |
    '| Procedures which are called by this one as Function :                                            |
    '           - GGroup.ValidateLinkTicket                                                              |
    '           - GMTicketGroup.LinkTicket                                                               |
    '|--------------------------------------------------------------------------------------------------|
    Public Function LinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean

        LinkTicket = ValidateLinkTicket(Ticket)
        If LinkTicket Then LinkTicket = GGlobal.MTicketGroup.LinkTicket(Me, Ticket, GCommit, "")

    End Function
    Public Function LinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean, ByVal OwnerCompanyCode As String) As Boolean

        LinkTicket = ValidateLinkTicket(Ticket)
        If LinkTicket Then LinkTicket = GGlobal.MTicketGroup.LinkTicket(Me, Ticket, GCommit, OwnerCompanyCode)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : UnLinkTicket                                                                            |
    '| Goal : Unlink ticket with group                                                                  |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : - ticket instance to unlink                                                                 |
    '        - a boolean value which gives the commit status                                          |
    '| Out : boolean                                                                                    |
    '| Procedures which call this one :                                                                 |
    '| Procedures which are called by this one as Function :                                            |
    '           - GGroup.ValidateUnLinkTicket                                                            |
    '           - GMTicketGroup.UnLinkTicket                                                             |
    '|--------------------------------------------------------------------------------------------------|
    Public Function UnLinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean

        UnLinkTicket = ValidateUnLinkTicket(Ticket)
        If UnLinkTicket Then UnLinkTicket = GGlobal.MTicketGroup.UnLinkTicket(Me, Ticket, GCommit, "")

    End Function
    Public Function UnLinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean, ByVal OwnerCompanyCode As String) As Boolean

        UnLinkTicket = ValidateUnLinkTicket(Ticket)
        If UnLinkTicket Then UnLinkTicket = GGlobal.MTicketGroup.UnLinkTicket(Me, Ticket, GCommit, OwnerCompanyCode)

    End Function

    '|--------------------------------------------------------------------------------------------------|
    '| Method : FindLinkTicket                                                                          |
    '| Goal : Find the ticket list which are linked with the group                                      |
    '| Return : A boolean value which specifies the result of the operation                             |
    '| In : actual group instance                                                                       |
    '| Out : The list of tickets linked with the actual group                                           |
    '| Procedures which call this one :                                                                 |
    '           - GPlanning.FindGroupTickets                                                             |
    '| Procedures which are called by this one as Function :                                            |
    '           - GMTicketGroup.FindLinkTicket                                                           |
    '|--------------------------------------------------------------------------------------------------|
    Public Function FindLinkTicket(ByRef Ticket As GTicket) As Boolean

        FindLinkTicket = GGlobal.MTicketGroup.FindLinkTicket(Me, Ticket)

    End Function

    Public Function GetIncludedTickets(ByRef tickets As System.Collections.Generic.Dictionary(Of GBasic.GTicketCodeUsage, GTicket)) As Boolean
        Return GGlobal.MTicketGroup.GetIncludedTickets(Me, tickets)
    End Function

    Private Function Mandatory() As Boolean

        Mandatory = True

        If mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, Error_Renamed.EMandatoryCompanyCode, EErrorLevel.ELError, "GGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, Error_Renamed.EMandatoryCode, EErrorLevel.ELError, "GGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarLabel.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, Error_Renamed.EMandatoryLabel, EErrorLevel.ELError, "GGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And mvarGroupType_Code.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, Error_Renamed.EMandatoryGroupTypeCode, EErrorLevel.ELError, "GGroup", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

    End Function

    Private Function ValidateDelete() As Boolean

        ValidateDelete = True

    End Function

    Private Function ValidateUpdate() As Boolean

        Dim GroupType As New GGroupType
        Dim Linked As Boolean

        ValidateUpdate = Mandatory()
        If ValidateUpdate Then
            ValidateUpdate = GGlobal.MTicketGroup.FindGroupType(mvarGroupType_Code, GroupType)
            If ValidateUpdate And GroupType.Exclusive.Value Then
                ValidateUpdate = GGlobal.MTicketGroup.IsLinkTicketsOtherGroup(Me, Linked)
                If ValidateUpdate And Not Linked Then
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, Error_Renamed.ELinkTicketsExclusive, EErrorLevel.ELError, "GGroup", "ValidateUpdate", "", "", 0, "")
                    ValidateUpdate = False
                End If
            End If
        End If

        If ValidateUpdate Then
            UpdateDate.Value = Now
        End If

        GroupType = Nothing

    End Function

    Private Function ValidateAddNew() As Boolean

        ValidateAddNew = Mandatory()

    End Function

    Private Function ValidateLinkTicket(ByRef Ticket As GTicket) As Boolean

        Dim GroupType As New GGroupType, Linked As Boolean

        ValidateLinkTicket = True
        Linked = True
        If ValidateLinkTicket Then

            '--> Verification unicite du ticket pour un groupe de ticket exclusif
            ValidateLinkTicket = GGlobal.MTicketGroup.FindGroupType(mvarGroupType_Code, GroupType)
            If ValidateLinkTicket AndAlso GroupType.Exclusive.Value Then
                ValidateLinkTicket = GGlobal.MTicketGroup.IsLinkTicketOtherGroup(Me, Ticket, Linked)
                If ValidateLinkTicket And Not Linked Then
                    GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, _
                        Error_Renamed.ELinkTicketAutorisation, EErrorLevel.ELError, "GGroup", "ValidateLinkTicket", _
                        Ticket.CompanyCode.Value & " " & Ticket.Code.Value & " " & Trim(Str(Ticket.MinUnit)), "", 0, "")
                    ValidateLinkTicket = False
                End If
            End If
        End If

        GroupType = Nothing

    End Function

    Private Function ValidateUnLinkTicket(ByRef Ticket As GTicket) As Boolean

        ValidateUnLinkTicket = True

    End Function

    Private Function ValidateCopyLinks(ByRef Model As GGroup) As Boolean

        Dim GroupType As New GGroupType

        ValidateCopyLinks = True

        If Model.CompanyCode.Value <> mvarCompanyCode.Value Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 36, _
                                   Error_Renamed.EValidateCopyLinksCompanyCode, EErrorLevel.ELError, _
                                   "GGroup", "ValidateCopyLinks", mvarCompanyCode.Value, "", 0, "")
            ValidateCopyLinks = False
        End If

    End Function

    Private Sub Class_Initialize_Renamed()

        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarGroupType_Code.Value = ""
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1

    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub


End Class
