' Customer contract built on GAbstractGContract: it adds a status byte and a privileged price
' group with its company code, and sends all persistence to GData.GGlobal.MContractCustomer.
' AddNew, Update and Delete each run a private validation step first and call the manager only
' when it passes, otherwise returning False with nothing written. Mandatory reports each missing
' field through GGlobal.GDI.Error. Price group links are added or all removed through the same
' manager. The form overrides return Nothing, and the constructor stamps the insert and update
' dates with the current time.
Imports System.Windows.Forms

Partial Public Class GContract
    Inherits GAbstractGContract
    ''' <summary>
    ''' Passed with every error raised here, so the Error_Renamed values are read as contract errors
    ''' rather than those of another domain.
    ''' </summary>
    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGContract

#Region "Other Contract Datas"
    Private mvarStatus As Byte 'status (0=validated,1=on approval, 2=on Modif, 3=on Memo, 4=rejected , 5 mis a jour)

    'Maj le 16/01/03 - ajout de ce champ au commerce
    Private mvarPrivilegedPriceGroup As New GBasic.GBString
    Private mvarPriceGroup_CompanyCode As New GBasic.GBString

#End Region
    ''' <summary>
    ''' The enum value goes to GDI.Error.Init as the error number; Mandatory raises
    ''' EMandatoryCompanyCode, EMandatoryCode and EMandatoryLabel.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode                        'Mandatory company code
        EMandatoryCode                              'Mandatory code
        EValidateLinkPG                              'Error during UpdateAllPG
        EMandatoryCustomerCode
        EMandatoryLabel
    End Enum
    Public Shared Function MakeItemList(ByVal Company As GCompany) As GBasic.GItemList
        MakeItemList = GData.GGData.MakeDefaultItemList("Contract", Company, False)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GData.GGData.MakeDefaultItemListWithoutCode("Contract", Company, False)
    End Function

    ''' <summary>
    ''' When Mandatory fails the manager is not called, so the False result is explained by the
    ''' errors already raised.
    ''' </summary>
    Public Overrides Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = ValidateAddNew()
        If OK Then
            OK = GData.GGlobal.MContractCustomer.AddNewContract(Me, GCommit)
        End If

        AddNew = OK
    End Function

    ''' <summary>
    ''' ValidateLinkPG returns True in every case, so the result depends only on
    ''' MContractCustomer.AddLinkPG.
    ''' </summary>
    Public Function AddLinkPG(ByRef PriceGroup As GPriceGroup, ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = ValidateLinkPG(PriceGroup)
        If OK Then
            OK = GData.GGlobal.MContractCustomer.AddLinkPG(Me, PriceGroup, GCommit)
        End If

        AddLinkPG = OK
    End Function

    ''' <summary>
    ''' ValidateDelete returns True in every case, so the result is whatever DeleteContract reports.
    ''' </summary>
    Public Overrides Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = ValidateDelete()
        If OK Then
            OK = GData.GGlobal.MContractCustomer.DeleteContract(Me, GCommit)
        End If

        Delete = OK
    End Function
    ''' <summary>
    ''' Removes the contract's price group links through the manager without any validation step.
    ''' </summary>
    Public Function DeleteAllPG(ByRef GCommit As Boolean) As Boolean
        DeleteAllPG = GData.GGlobal.MContractCustomer.DeleteAllPG(Me, GCommit)
    End Function
    Public Overrides Function Update(ByRef GCommit As Boolean) As Boolean
        Dim OK As Boolean

        OK = ValidateUpdate()
        If OK Then
            OK = GData.GGlobal.MContractCustomer.UpdateContract(Me, GCommit)
        End If

        Update = OK
    End Function

    Public Overrides Function GetSalePriceGroupeList(ByRef PGList As GBasic.GCollectionGCodeAndCompany) As Boolean
        GetSalePriceGroupeList = GData.GGlobal.MContractCustomer.GetSalePriceGroupeList(Me, PGList)
    End Function

#Region "Properties"
    Public Property PriceGroup_CompanyCode As GBasic.GBString
        Get
            PriceGroup_CompanyCode = mvarPriceGroup_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPriceGroup_CompanyCode = Value
        End Set
    End Property

    Public Property PrivilegedPriceGroup As GBasic.GBString
        Get
            PrivilegedPriceGroup = mvarPrivilegedPriceGroup
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPrivilegedPriceGroup = Value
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
#End Region

    ''' <summary>
    ''' Every check runs even after one fails, so a contract with empty company code, code and label
    ''' raises three errors and returns False once.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim OK As Boolean
        OK = True
        If mvarCompanyCode.Value = "" Then
            GData.GGlobal.GDI.Error.Init(GData.GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GContract", "Mandatory")
            OK = False
        End If
        If mvarCode.Value = "" Then
            GData.GGlobal.GDI.Error.Init(GData.GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GContract", "Mandatory")
            OK = False
        End If
        If mvarLabel.Value = "" Then
            GData.GGlobal.GDI.Error.Init(GData.GGlobal.MMessage, MyDomain, Error_Renamed.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GContract", "Mandatory")
            OK = False
        End If

        Mandatory = OK
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function


    ''' <summary>
    ''' UpdateDate is refreshed only after the required fields pass, so a rejected update keeps the
    ''' previous timestamp.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim OK As Boolean

        OK = Mandatory()
        If OK Then
            UpdateDate.Value = Now
        End If
        ValidateUpdate = OK
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateLinkPG(ByRef PriceGroup As GPriceGroup) As Boolean
        ValidateLinkPG = True
    End Function

    ''' <summary>
    ''' No open form is tracked for contracts, so callers get Nothing.
    ''' </summary>
    Public Overrides Function IsOpen(ByVal MDIs As Collection) As Form
        IsOpen = Nothing
    End Function

    Public Overrides Function Show(ByRef frmMain As System.Windows.Forms.Form, ByVal frmList As System.Windows.Forms.Form, ByRef Cashier As GCashier, ByRef CreateFrom As Boolean, ByVal Company As GCompany) As Form
        Show = Nothing
    End Function

    ''' <summary>
    ''' Now is read twice, so the insert and update dates match only to within the time between the
    ''' two calls.
    ''' </summary>
    Public Sub New()
        mvarInsertDate.Value = Now

        mvarUpdateDate.Value = Now
    End Sub
End Class
