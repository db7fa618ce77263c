' Holds one authorised extra-info entry, keyed by company code and code, with a label and the kind
' of client info it applies to. AddNew and Update first check that all four values are set and, if
' so, hand the object to MSaleClient for the database write. Delete goes to MSaleClient without
' checks. The GCommit flag is passed through unchanged, so MSaleClient decides how the transaction
' is handled.
Option Explicit On

<System.Runtime.InteropServices.ProgId("GMoreInfoAutorised_NET.GMoreInfoAutorised")> Public Class GMoreInfoAutorised

#Region "Properties"
    Private mvarCompanyCode As GBasic.GBString
    Private mvarCode As GBasic.GBString
    Private mvarLabel As GBasic.GBString
    Private mvarInfoClient As GDeclaration.EInfoClient

    Public Property CompanyCode() As GBasic.GBString
        Get
            Return mvarCompanyCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCompanyCode = value
        End Set
    End Property

    Public Property Code() As GBasic.GBString
        Get
            Return mvarCode
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarCode = value
        End Set
    End Property

    Public Property Label() As GBasic.GBString
        Get
            Return mvarLabel
        End Get
        Set(ByVal value As GBasic.GBString)
            mvarLabel = value
        End Set
    End Property

    Public Property InfoClient() As GDeclaration.EInfoClient
        Get
            Return mvarInfoClient
        End Get
        Set(ByVal value As GDeclaration.EInfoClient)
            mvarInfoClient = value
        End Set
    End Property
#End Region

#Region "Methods"

#Region "Validations"

#Region "Rq"
    ''' <summary>
    ''' Message identifiers passed to GGCI.Error.Init. As an enum without explicit values, they are
    ''' numbered 0 to 3 in the order shown.
    ''' </summary>
    Private Enum ELabel
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
        EMandatoryInfoClient
    End Enum

    ''' <summary>
    ''' Checks the four fields in order and stops at the first missing one, because each test
    ''' requires MandatoryRet to still be True, so only that field's message is recorded. An empty
    ''' string counts as missing for the three strings, and EICNone counts as missing for
    ''' InfoClient.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim MandatoryRet As Boolean

        MandatoryRet = True

        If MandatoryRet And mvarCompanyCode.Value = "" Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            MandatoryRet = False
        End If

        If MandatoryRet And mvarCode.Value = "" Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            MandatoryRet = False
        End If

        If MandatoryRet And mvarLabel.Value = "" Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            MandatoryRet = False
        End If

        If MandatoryRet And mvarInfoClient = GDeclaration.EInfoClient.EICNone Then
            Call GGCI.Error.Init(MMessage, EGGCDomain.EGGCGMoreInfoAutorised, ELabel.EMandatoryInfoClient, GBasic.GDeclaration.EErrorLevel.ELError, "GMoreInfoAutorised", "Mandatory", "", "", 0, "")
            MandatoryRet = False
        End If

        Mandatory = MandatoryRet
    End Function
#End Region

#Region "Validate"
    ''' <summary>
    ''' Always returns True, so Delete never rejects an object before passing it on.
    ''' </summary>
    Private Function ValidateDelete() As Boolean
        Dim ValidateDeleteRet As Boolean

        ValidateDeleteRet = True

        ValidateDelete = ValidateDeleteRet
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim ValidateUpdateRet As Boolean

        ValidateUpdateRet = True

        If ValidateUpdateRet Then ValidateUpdateRet = Mandatory()

        ValidateUpdate = ValidateUpdateRet
    End Function

    Private Function ValidateAddNew() As Boolean
        Dim ValidateAddNewRet As Boolean

        ValidateAddNewRet = True

        If ValidateAddNewRet Then ValidateAddNewRet = Mandatory()

        ValidateAddNew = ValidateAddNewRet
    End Function
#End Region

#End Region

#Region "Writes"

    ''' <summary>
    ''' GCommit is taken ByRef and forwarded as it is. A failed validation returns False without
    ''' calling MSaleClient, with the reason already stored in GGCI.Error.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim AddNewRet As Boolean

        AddNewRet = True

        If AddNewRet Then AddNewRet = ValidateAddNew()

        If AddNewRet Then AddNewRet = MSaleClient.AddNewMoreInfoAutorised(Me, GCommit)

        AddNew = AddNewRet
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim DeleteRet As Boolean

        DeleteRet = True

        If DeleteRet Then DeleteRet = ValidateDelete()

        If DeleteRet Then DeleteRet = MSaleClient.DeleteMoreInfoAutorised(Me, GCommit)

        Delete = DeleteRet
    End Function

    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim UpdateRet As Boolean

        UpdateRet = True

        If UpdateRet Then UpdateRet = ValidateUpdate()

        If UpdateRet Then UpdateRet = MSaleClient.UpdateMoreInfoAutorised(Me, GCommit)

        Update = UpdateRet
    End Function
#End Region

#End Region

#Region "Constructor/Destructor"

#Region "Constructor/Destructor"

    ''' <summary>
    ''' Resets the fields to empty strings and EICNone, which is exactly what Mandatory reports as
    ''' missing, so a new object must be filled in before AddNew can succeed.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarInfoClient = GDeclaration.EInfoClient.EICNone
    End Sub

    ''' <summary>
    ''' The three GBString objects are created before Class_Initialize_Renamed runs, because that
    ''' method assigns their Value and needs the instances to exist.
    ''' </summary>
    Public Sub New()
        mvarCompanyCode = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarLabel = New GBasic.GBString
        Call Class_Initialize_Renamed()
    End Sub

    Private Sub Class_Terminate_Renamed()
        mvarCompanyCode = Nothing
        mvarCode = Nothing
        mvarLabel = Nothing
    End Sub
#End Region

#End Region

End Class
