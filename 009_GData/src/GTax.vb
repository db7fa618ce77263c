' Represents a tax record under a COM ProgId. Its fields are stored in private GBasic wrappers
' exposed through properties, and add, update and delete go to GGlobal.MPayment after local
' validation. Rate periods are added or cleared through separate calls on the same payment layer.
' The constructor must create the wrappers before Class_Initialize_Renamed writes their Value.
' Mandatory reports the first empty mandatory field through GGlobal.GDI.Error, and two shared
' helpers build selection lists, one by tax and one by distinct rate.
Option Explicit On
Imports System.Runtime.InteropServices

<ProgId("GTax_NET.GTax")> Public Class GTax

    Private Const MyDomain = GDeclaration.EGDDomain.EGDDGTax
    Private mvarCompanyCode As GBasic.GBString
    Private mvarCode As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    Private mvarFiscalId As GBasic.GBString
    Private mvarStatus As Byte
    ''' <summary>
    ''' Only ExternalRef is created at declaration; the other wrappers are created in New.
    ''' </summary>
    Private mvarExternalRef As New GBasic.GBString

    Public Shared Function MakeItemList(Company As GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Tax", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListTaxRate(Company As GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        Dim mySql As String

        ' DISTINCT collapses rows that repeat the same company, rate and label, for example two
        ' periods of one tax at the same rate. The label is the right-trimmed tax code, a space,
        ' then the tax label.
        mySql = "SELECT DISTINCT TaxPeriod.CompanyCode, TaxPeriod.Rate AS TaxRate, rtrim(TaxPeriod.Tax_Code) + ' ' + Tax.Label AS TaxRateLabel"
        mySql = mySql & " FROM TaxPeriod,Tax"
        ' The comparison fragment, operator included, comes from VBtoSQLEgal on the company code
        ' and is appended straight after the column name.
        mySql = mySql & " WHERE TaxPeriod.CompanyCode" & Company.Code.VBtoSQLEgal()
        mySql = mySql & " AND TaxPeriod.CompanyCode=Tax.CompanyCode"
        mySql = mySql & " AND TaxPeriod.Tax_Code = Tax.Code"
        mySql = mySql & " ORDER BY TaxPeriod.Rate"

        ' The rate column serves as the item code and TaxRateLabel as its text; the supplier flag
        ' passed is Company.IsOtherConfigSuppliers.
        Return GGData.MakeItemList(True, Company.IsOtherConfigSuppliers, mySql, "TaxRate", "CompanyCode", "TaxRateLabel")
    End Function

#Region "AddNew"
    ''' <summary>
    ''' Returns False without calling MPayment when mandatory fields are missing; GCommit is
    ''' forwarded as received.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateAddNew()
        If GReturnValue Then GReturnValue = GGlobal.MPayment.AddNewTax(Me, GCommit)
        AddNew = GReturnValue
    End Function
#End Region
#Region "Delete"
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateDelete()
        If GReturnValue Then GReturnValue = GGlobal.MPayment.DeleteTax(Me, GCommit)
        Delete = GReturnValue
    End Function
#End Region
#Region "Update"
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateUpdate()
        If GReturnValue Then GReturnValue = GGlobal.MPayment.UpdateTax(Me, GCommit)
        Update = GReturnValue
    End Function
#End Region
#Region "Find"
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GTax)
        Return GGlobal.MPayment.FindTaxByExternalRef(ExternalRef)
    End Function

#End Region
    ''' <summary>
    ''' ValidateAddNewPeriod always returns True, so this always forwards the start date and rate to
    ''' MPayment.AddNewPeriod along with this tax.
    ''' </summary>
    Public Function AddNewPeriod(ByRef StartDate As GBasic.GBDate, ByRef Rate As GBasic.GBDouble, ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateAddNewPeriod()
        If GReturnValue Then GReturnValue = GGlobal.MPayment.AddNewPeriod(Me, StartDate, Rate, GCommit)
        AddNewPeriod = GReturnValue
    End Function
    ''' <summary>
    ''' Forwards straight to MPayment.DeleteAllPeriod, with no validation step.
    ''' </summary>
    Public Function DeleteAllPeriod(ByRef GCommit As Boolean) As Boolean
        DeleteAllPeriod = GGlobal.MPayment.DeleteAllPeriod(Me, GCommit)
    End Function

    Public Property FiscalId() As GBasic.GBString
        Get
            FiscalId = mvarFiscalId
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFiscalId = Value
        End Set
    End Property
    Public Property ExternalRef() As GBasic.GBString
        Get
            Return mvarExternalRef
        End Get
        Set(value As GBasic.GBString)
            mvarExternalRef = value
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
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Checks company code, then code, then label. Once one is empty the later checks are skipped,
    ''' so only the first missing field raises an error.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = True

        If mvarCompanyCode.Value = "" Then
            ' Le champ "Bureau" doit être renseigné.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GTax", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And mvarCode.Value = "" Then
            'Champs obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GTax", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And mvarLabel.Value = "" Then
            'Champs obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 16, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GTax", "Mandatory")
            GReturnValue = False
        End If

        Mandatory = GReturnValue
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Update and add share the same mandatory check; delete and period addition are never blocked.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = Mandatory()
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateAddNewPeriod() As Boolean
        ValidateAddNewPeriod = True
    End Function

    ''' <summary>
    ''' Must run after New creates the wrappers, because it writes their Value. Status defaults to 1
    ''' and ExternalRef keeps its declared wrapper.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = String.Empty
        mvarCode.Value = String.Empty
        mvarLabel.Value = String.Empty
        mvarStatus = 1
        mvarFiscalId.Value = String.Empty
    End Sub
    Public Sub New()
        MyBase.New()
        ' These must be created before Class_Initialize_Renamed runs, because it dereferences each
        ' wrapper and would fail on Nothing.
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        mvarFiscalId = New GBasic.GBString

        Class_Initialize_Renamed()
    End Sub
End Class
