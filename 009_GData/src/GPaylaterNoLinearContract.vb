' Holds one non-linear pay-later contract and hands all storage, ticket links and pricing to
' GGLobal.MPaylaterNoLinearContract. AddNew and Update first call Mandatory, which requires the
' inherited company code, code and label. Unlike the linear contract, it has no ticket fields and
' checks none: tickets are attached separately through the link methods. Update sets UpdateDate
' before the manager writes, and Delete runs no checks.
Option Strict Off
Option Explicit On

Imports System.Collections.Generic
'-----------------------------------------------------------------------
'Class GPaylaterNoLinearContract
'-----------------------------------------------------------------------
Public Class GPaylaterNoLinearContract
    Inherits GAbstractGPaylaterContract
    ''' <summary>
    ''' Tags every error raised here so its number is read against this entity.
    ''' </summary>
    Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGPaylaterNoLinearContract

    ''' <summary>
    ''' Implicit values 0 to 2 are passed to GDI.Error.Init, so reordering members changes the
    ''' reported codes.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Private mvarStatus As Byte
    ''' <summary>
    ''' Builds the default list for the "PaylaterNoLinear" entity of the given company, always
    ''' without suppliers.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("PaylaterNoLinear", Company, False)
    End Function

    ''' <summary>
    ''' WithSuppliers is not forwarded; False is always passed.
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("PaylaterNoLinear", Company, False)
    End Function

    Public Property Status() As Byte
        Get
            Status = mvarStatus
        End Get
        Set(ByVal Value As Byte)
            mvarStatus = Value
        End Set
    End Property

    ''' <summary>
    ''' Validation comes first, so an incomplete record is never passed to AddNewContract. The
    ''' result is False if either step fails.
    ''' </summary>
    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateAddNew()
        If Valid Then
            Valid = GGLobal.MPaylaterNoLinearContract.AddNewContract(Me, GCommit)
        End If

        AddNew = Valid
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so the result comes only from DeleteContract. Existing
    ''' ticket links are handled by DeleteAllLink, which is a separate call.
    ''' </summary>
    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateDelete()
        If Valid Then
            Valid = GGLobal.MPaylaterNoLinearContract.DeleteContract(Me, GCommit)
        End If

        Delete = Valid
    End Function

    ''' <summary>
    ''' The UpdateDate set during validation stays changed in memory even if UpdateContract fails.
    ''' </summary>
    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Dim Valid As Boolean

        Valid = ValidateUpdate()
        If Valid Then
            Valid = GGLobal.MPaylaterNoLinearContract.UpdateContract(Me, GCommit)
        End If

        Update = Valid
    End Function

    ''' <summary>
    ''' The manager fills PermissionNumberOfUnits and Amount through ByRef and returns the ticket
    ''' code usage.
    ''' </summary>
    Public Overrides Function GetPaylaterData(ByVal PriceGroup As GPriceGroup, ByVal RemainingCredit As Integer, ByRef PermissionNumberOfUnits As Integer, ByRef Amount As GBasic.GBDouble) As GBasic.GTicketCodeUsage
        GetPaylaterData = GGLobal.MPaylaterNoLinearContract.GetPaylaterData(Me, PriceGroup, RemainingCredit, PermissionNumberOfUnits, Amount)
    End Function
    ''' <summary>
    ''' Each check runs only while Valid is still True, so only the first missing field is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim Valid As Boolean

        Valid = True
        If Valid AndAlso mvarCompanyCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid AndAlso mvarCode.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        If Valid AndAlso mvarLabel.Value = "" Then
            GDI.Error.Init(MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GPaylaterNoLinearContract", "Mandatory", "", "", 0, "")
            Valid = False
        End If
        Mandatory = Valid
    End Function
    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim Valid As Boolean

        Valid = Mandatory()

        If Valid Then
            ' The date is stamped only after the mandatory checks pass.
            UpdateDate.Value = Now
        End If

        ValidateUpdate = Valid
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    ' link a contract with its tickets
    Public Function LinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        ' GCommit is taken ByVal here, unlike in AddNew, Update and Delete.
        LinkTicket = GGLobal.MPaylaterNoLinearContract.LinkTicket(Me, Ticket, GCommit)
    End Function

    ' unlink a contract with one ticket
    Public Function UnLinkTicket(ByVal Ticket As GTicket, ByVal GCommit As Boolean) As Boolean
        ' Removes only the link to the given ticket; DeleteAllLink removes every link.
        UnLinkTicket = GGLobal.MPaylaterNoLinearContract.UnLinkTicket(Me, Ticket, GCommit)
    End Function

    ' GBUGBB-1536 : Look for tickets with a given ticketCodeUsage
    Public Function GetIncludedTickets(ByRef tickets As Dictionary(Of GBasic.GTicketCodeUsage, GTicket)) As Boolean
        ' The caller passes the dictionary ByRef; entries are keyed by ticket code usage, and the
        ' Boolean result comes straight from the manager.
        Return GGLobal.MPaylaterNoLinearContract.GetIncludedTickets(Me, tickets)
    End Function

    Public Function DeleteAllLink(ByVal GCommit As Boolean) As Boolean
        ' Works on links only; the contract record itself is removed by Delete.
        DeleteAllLink = GGLobal.MPaylaterNoLinearContract.DeleteAllLinkContract(Me, GCommit)
    End Function

    Public Function CopyLinks(ByVal CopyContract As GPaylaterNoLinearContract, ByVal GCommit As Boolean) As Boolean
        ' Passes this contract first and CopyContract second. Which way the links are copied is
        ' decided by the manager's CopyLinks.
        CopyLinks = GGLobal.MPaylaterNoLinearContract.CopyLinks(Me, CopyContract, GCommit)
    End Function

    ''' <summary>
    ''' Always returns Nothing, so no open form is reported for this contract.
    ''' </summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As System.Windows.Forms.Form
        IsOpen = Nothing
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As System.Windows.Forms.Form
        Show = Nothing
    End Function

    ''' <summary>
    ''' Both dates start at construction time.
    ''' </summary>
    Public Sub New()
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
    End Sub
End Class
'-----------------------------------------------------------------------
'End Class GPaylaterNoLinearContract
'-----------------------------------------------------------------------
