' Holds one family record with its mailing flags and timestamps, and hands it to MFamily to check
' links, insert, update or delete it. AddNew and Update both require a company code and a code
' through Mandatory. Update also stamps UpdateDate with the current time just before saving. A
' successful AddNew finishes by having MFamily set up the Members and Clients collections. New
' allocates every wrapper field and then gives it a starting value, and Finalize drops the
' references when the object is collected.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GData
Imports GDevice
Imports GSale
Imports System.Runtime.InteropServices

''' <summary>
''' The ProgId attribute gives COM clients the registered name for creating this class.
''' </summary>
<ProgId("GFamily_NET.GFamily")> Public Class GFamily
    Private mvarCompanyCode As GBString
    Private mvarCode As GBString
    Private mvarLabel As GBString
    Private mvarFamilyType_ListCode As GBString
    Private mvarMailing As GBBoolean
    Private mvarCommercialMailing As GBBoolean
    Private mvarThirdPartMailing As GBBoolean
    Private mvarFExternalRef As GBString
    Private mvarInsertDate As GBDate
    Private mvarUpdateDate As GBDate
    ''' <summary>
    ''' Starts True, and nothing in this class changes it except its property setter.
    ''' </summary>
    Private mvarEmpty As GBBoolean
    ''' <summary>
    ''' New leaves Members and Clients as Nothing; AddNew's last step passes the object to
    ''' MFamily.initMemberAndClientCollection once the insert has succeeded.
    ''' </summary>
    Public Members As Collection
    Public Clients As Collection

    Public Function ControlLink(ByVal Codes As GCollectionString) As Boolean
        ControlLink = True
        ' The True seed makes the If always run, so the result is MFamily.ControlLink's for this
        ' family and the given code collection.
        If ControlLink Then ControlLink = MFamily.ControlLink(Me, Codes)
    End Function
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = True
        AddNew = ValidateAddNew()
        ' AddNew runs three gated stages: validation, insert, then collection setup, and each runs
        ' only if the one before returned True. Example: a missing Code stops at validation, so
        ' nothing is inserted and the collections stay Nothing. A False result does not say which
        ' stage failed.
        If AddNew Then AddNew = MFamily.AddNewFamily(Me, GCommit)

        If AddNew Then AddNew = MFamily.initMemberAndClientCollection(Me)
    End Function

    '-------------------------------------------------------------------------------
    'Name: Delete
    '-------------------------------------------------------------------------------
    Public Function Delete(ByRef All As Boolean, ByRef GCommit As Boolean) As Boolean
        Delete = True
        Delete = ValidateDelete()
        ' ValidateDelete always returns True, so All and GCommit always reach MFamily.DeleteFamily
        ' unchanged.
        If Delete Then Delete = MFamily.DeleteFamily(Me, All, GCommit)
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = True
        Update = ValidateUpdate()
        If Update Then Update = MFamily.UpdateFamily(Me, GCommit)
    End Function

    '-------------------------------------------------------------------------------
    'Name: ValidateAddNew
    '-------------------------------------------------------------------------------
    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = True
        ValidateAddNew = Mandatory()
    End Function

    '-------------------------------------------------------------------------------
    'Name: ValidateDelete
    '-------------------------------------------------------------------------------
    Private Function ValidateDelete() As Boolean
        ' No checks run before a delete; this always returns True.
        ValidateDelete = True
    End Function

    '-------------------------------------------------------------------------------
    'Name: ValidateUpdate
    '-------------------------------------------------------------------------------
    Private Function ValidateUpdate() As Boolean
        ValidateUpdate = True
        ValidateUpdate = Mandatory()
        ' The timestamp is written through the UpdateDate property onto the held GBDate, and only
        ' when Mandatory passes. So MFamily.UpdateFamily sees the new time, and a rejected update
        ' keeps the old one.
        If ValidateUpdate Then UpdateDate.Value = CDate(Now)
    End Function

    '--------------------------------------------------------------------------------
    'Name: Mandatory
    'Functionality: Family object's fields control.
    'Object: GFamily
    '--------------------------------------------------------------------------------
    Private Function Mandatory() As Boolean
        ' Checks the company code, then the code; the second test requires the first to pass, so
        ' at most one error is recorded under the EGGCGFamily domain.
        Mandatory = True

        If Mandatory And (mvarCompanyCode.Value = "") Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGFamily, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GFamily", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

        If Mandatory And (mvarCode.Value = "") Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGFamily, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GFamily", "Mandatory", "", "", 0, "")
            Mandatory = False
        End If

    End Function

    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal value As GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal value As GBString)
            mvarCode = value
        End Set
    End Property

    Public Property Label() As GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal value As GBString)
            mvarLabel = value
        End Set
    End Property

    Public Property FamilyType_ListCode() As GBString
        Get
            FamilyType_ListCode = mvarFamilyType_ListCode
        End Get
        Set(ByVal value As GBString)
            mvarFamilyType_ListCode = value
        End Set
    End Property

    Public Property Mailing() As GBBoolean
        Get
            Mailing = mvarMailing
        End Get
        Set(ByVal value As GBBoolean)
            mvarMailing = value
        End Set
    End Property

    Public Property CommercialMailing() As GBBoolean
        Get
            CommercialMailing = mvarCommercialMailing
        End Get
        Set(ByVal value As GBBoolean)
            mvarCommercialMailing = value
        End Set
    End Property

    Public Property ThirdPartMailing() As GBBoolean
        Get
            ThirdPartMailing = mvarThirdPartMailing
        End Get
        Set(ByVal value As GBBoolean)
            mvarThirdPartMailing = value
        End Set
    End Property

    Public Property FExternalRef() As GBString
        Get
            FExternalRef = mvarFExternalRef
        End Get
        Set(ByVal value As GBString)
            mvarFExternalRef = value
        End Set
    End Property

    Public Property InsertDate() As GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal value As GBDate)
            mvarInsertDate = value
        End Set
    End Property

    Public Property UpdateDate() As GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal value As GBDate)
            mvarUpdateDate = value
        End Set
    End Property

    Public Property Empty() As GBBoolean
        Get
            Empty = mvarEmpty
        End Get
        Set(ByVal value As GBBoolean)
            mvarEmpty = value
        End Set
    End Property

    ''' <summary>
    ''' Unlike the sale operation's dates, InsertDate and UpdateDate start at the construction time
    ''' rather than null, and Empty starts True. This must run after New allocates the fields.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarFamilyType_ListCode.Value = ""
        mvarMailing.Value = False
        mvarCommercialMailing.Value = False
        mvarThirdPartMailing.Value = False
        mvarFExternalRef.Value = ""
        mvarInsertDate.Value = CDate(Now)
        mvarUpdateDate.Value = CDate(Now)
        mvarEmpty.Value = True
    End Sub
    Public Sub New()
        mvarCompanyCode = New GBString
        mvarCode = New GBString
        mvarLabel = New GBString
        mvarFamilyType_ListCode = New GBString
        mvarMailing = New GBBoolean
        mvarCommercialMailing = New GBBoolean
        mvarThirdPartMailing = New GBBoolean
        mvarFExternalRef = New GBString
        mvarInsertDate = New GBDate
        mvarUpdateDate = New GBDate
        mvarEmpty = New GBBoolean
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Drops the wrapper and collection references. It runs from Finalize, on the garbage
    ''' collector's schedule, not at any fixed point in the program.
    ''' </summary>
    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
        mvarFamilyType_ListCode = Nothing
        mvarMailing = Nothing
        mvarFExternalRef = Nothing
        mvarInsertDate = Nothing
        mvarUpdateDate = Nothing
        mvarEmpty = Nothing
        Members = Nothing
        Clients = Nothing
    End Sub
    ''' <summary>
    ''' Runs the cleanup before the base finalizer; .NET calls finalizers only when the collector
    ''' reclaims the object.
    ''' </summary>
    Protected Overrides Sub Finalize()
        Class_Terminate_Renamed()
        MyBase.Finalize()
    End Sub
    ''' <summary>
    ''' These values are the error codes that Mandatory passes to GGCI.Error.Init, so renumbering
    ''' them changes what is reported.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode = 0
        EMandatoryCode = 1
        EMandatoryLabel = 2
    End Enum

End Class
