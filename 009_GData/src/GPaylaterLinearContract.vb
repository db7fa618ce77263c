' Holds one linear pay-later contract and hands storage and pricing to
' GGLobal.MPaylaterLinearContract. AddNew and Update first call Mandatory, which requires the
' inherited company code, code and label plus a ticket reference made of Ticket_CompanyCode and
' Ticket_Code. Delete runs no checks. Update sets UpdateDate before the manager writes, and the
' constructor sets both insert and update dates. GetPaylaterData does no work itself: it passes
' this contract and its arguments to the manager. IsOpen and Show return Nothing, so no form is
' tied to this type.
Option Strict Off
Option Explicit On

'-----------------------------------------------------------------------
'Class GPaylaterLinearContract
'-----------------------------------------------------------------------
Public Class GPaylaterLinearContract
    Inherits GAbstractGPaylaterContract
    ''' <summary>
    ''' Every error raised here carries this domain, so a reported error number is read against this
    ''' entity and not another one.
    ''' </summary>
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaylaterLinearContract
    ''' <summary>
    ''' Members take the implicit values 0 to 3 and are passed to GDI.Error.Init as numbers, so
    ''' inserting or reordering members changes the codes reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryTicket
    End Enum
    Private mvarStatus As Byte
    ''' <summary>
    ''' Ticket_CompanyCode and Ticket_Code together name the ticket the contract uses, and Mandatory
    ''' rejects the record if either is empty.
    ''' </summary>
    Private mvarTicket_CompanyCode As New GBasic.GBString
    Private mvarTicket_Code As New GBasic.GBString
    ''' <summary>
    ''' Mandatory does not check Ticket_MinUnit, so zero and negative values reach the manager
    ''' unchanged.
    ''' </summary>
    Private mvarTicket_MinUnit As Short
    ''' <summary>
    ''' The Max_Ticket fields are only carried for the manager; no validation here reads them.
    ''' </summary>
    Private mvarMax_TicketCompanyCode As New GBasic.GBString
    Private mvarMax_TicketCode As New GBasic.GBString
    Private mvarMax_TicketMinUnit As Short
    ''' <summary>
    ''' Builds the default list for the "PaylaterLinear" entity of the given company, always without
    ''' suppliers.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("PaylaterLinear", Company, False)
    End Function

    ''' <summary>
    ''' WithSuppliers is accepted for a common call shape, but False is always passed on.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("PaylaterLinear", Company, False)
    End Function

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    Public Property Ticket_CompanyCode() As GBasic.GBString
        Get
            Ticket_CompanyCode = mvarTicket_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_CompanyCode = Value
        End Set
    End Property

    Public Property Ticket_Code() As GBasic.GBString
        Get
            Ticket_Code = mvarTicket_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTicket_Code = Value
        End Set
    End Property

    Public Property Ticket_MinUnit() As Short
        Get
            Ticket_MinUnit = mvarTicket_MinUnit
        End Get
        Set(ByVal Value As Short)
            mvarTicket_MinUnit = Value
        End Set
    End Property

    Property Max_TicketCompanyCode() As GBasic.GBString
        Get
            Max_TicketCompanyCode = mvarMax_TicketCompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMax_TicketCompanyCode = Value
        End Set
    End Property

    Property Max_TicketCode() As GBasic.GBString
        Get
            Max_TicketCode = mvarMax_TicketCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMax_TicketCode = Value
        End Set
    End Property

    Property Max_TicketMinUnit() As Short
        Get
            Max_TicketMinUnit = mvarMax_TicketMinUnit
        End Get
        Set(ByVal Value As Short)
            mvarMax_TicketMinUnit = Value
        End Set
    End Property

    ''' <summary>
    ''' Validation runs before the manager, so a record missing a mandatory field never reaches
    ''' storage. GCommit is forwarded unchanged. The result is False if either step fails.
    ''' </summary>
    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateAddNew()
        If Valid Then
            Valid = GGLobal.MPaylaterLinearContract.AddNewContract(Me, GCommit)
        End If

        AddNew = Valid
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so the result depends only on DeleteContract.
    ''' </summary>
    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateDelete()
        If Valid Then
            Valid = GGLobal.MPaylaterLinearContract.DeleteContract(Me, GCommit)
        End If

        Delete = Valid
    End Function

    ''' <summary>
    ''' ValidateUpdate changes UpdateDate in memory before the write. If UpdateContract then fails,
    ''' the object keeps the new date.
    ''' </summary>
    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateUpdate()
        If Valid Then
            Valid = GGLobal.MPaylaterLinearContract.UpdateContract(Me, GCommit)
        End If

        Update = Valid
    End Function

    ''' <summary>
    ''' PermissionNumberOfUnits and Amount are ByRef so the manager can return values through them
    ''' alongside the ticket code usage it returns.
    ''' </summary>
    Public Overrides Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        GetPaylaterData = GGLobal.MPaylaterLinearContract.GetPaylaterData(Me, PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function

    ''' <summary>
    ''' Each test is guarded by Valid, so checking stops at the first missing field and only one
    ''' error goes into MMessage. With code and label both empty, only EMandatoryCode is recorded.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean

        Valid = True
        If Valid AndAlso mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid AndAlso mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid AndAlso mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If

        'GBUGBB-1092 - we can have minUnit = "0"
        If Valid Then
            ' A single error, EMandatoryTicket, covers an empty company code, an empty ticket
            ' code, or both.
            If mvarTicket_CompanyCode.Value = "" OrElse mvarTicket_Code.Value = "" Then
                GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryTicket, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterLinearContract", "Mandatory", "", "", 0, "")
                Valid = False
            End If
        End If

        Mandatory = Valid
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' The date is stamped only after the mandatory checks pass, so a rejected update leaves
    ''' UpdateDate as it was.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim Valid As Boolean

        Valid = Mandatory()

        If Valid Then
            UpdateDate.Value = Now
        End If

        ValidateUpdate = Valid
    End Function

    ''' <summary>
    ''' Always returns Nothing, so callers looking for an open form for this contract find none.
    ''' </summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form
        IsOpen = Nothing
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form
        Show = Nothing
    End Function

    ''' <summary>
    ''' Both dates start at construction time. UpdateDate is moved forward again by each successful
    ''' ValidateUpdate.
    ''' </summary>
    Public Sub New()
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
    End Sub
End Class
'-----------------------------------------------------------------------
'End Class GPaylaterLinearContract
'-----------------------------------------------------------------------
