''' <summary>
''' Represents a support record whose fields are GBasic wrapper values. Add, update and delete go
''' through GGlobal.MPrinting only after a local validation step succeeds. Mandatory checks company
''' code, code and label in that order and reports the first empty one through GGlobal.GDI.Error.
''' MediaKind resolves the linked GSupportType when first read and caches its Kind.
''' </summary>
Public Class GSupport
    Private Const MyDomain = GDeclaration.EGDDomain.EGDDGSupport
    Public CompanyCode As New GBasic.GBString
    Public Code As New GBasic.GBString
    Public Label As New GBasic.GBString
    Public Duplicate As New GBasic.GBBoolean
    Public Ticket_CompanyCode As New GBasic.GBString
    Public Ticket_Code As New GBasic.GBString
    Public Ticket_MinUnit As New GBasic.GBInteger
    Public InsertDate As New GBasic.GBDate
    Public UpdateDate As New GBasic.GBDate

    Public Logo As New GBasic.GBString
    Public ExternalRef As New GBasic.GBString

    Public SupportType_Code As New GBasic.GBString
    Public SupportType_CompanyCode As New GBasic.GBString

    ''' <summary>
    ''' Returns False without touching storage when validation fails; otherwise it returns the
    ''' printing layer's result. GCommit is passed through as received.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateAddNew()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.AddNewSupport(Me, GCommit)
        End If
        AddNew = GReturnValue
    End Function
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateUpdate()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.UpdateSupport(Me, GCommit)
        End If
        Update = GReturnValue
    End Function
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = ValidateDelete()
        If GReturnValue Then
            GReturnValue = GGlobal.MPrinting.DeleteSupport(Me, GCommit)
        End If
        Delete = GReturnValue
    End Function

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GSupport)
        Return GGlobal.MPrinting.FindSupportByExternalRef(ExternalRef)
    End Function

    Public Shared Function MakeItemList(Company As GCompany, WithSuppliers As Boolean) As GBasic.GItemList
        Return GGData.MakeDefaultItemList("Support", Company, WithSuppliers)
    End Function

    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = Mandatory()
        ' The timestamp is set only after the mandatory fields pass, so a rejected update leaves
        ' UpdateDate unchanged; it is set before MPrinting.UpdateSupport runs.
        If GReturnValue Then UpdateDate.Value = Now()

        ValidateUpdate = GReturnValue
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Stops at the first empty field: once GReturnValue is False the later checks are skipped, so
    ''' one error is raised per call. For example, an empty company code and an empty label yield
    ''' only EMandatoryCompanyCode.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim GReturnValue As Boolean

        GReturnValue = True

        If CompanyCode.Value = "" Then
            ' Le champ "Bureau" doit être renseigné.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 26, EError.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.Critical, "GSupport", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And Code.Value = "" Then
            'Champs obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 26, EError.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.Critical, "GSupport", "Mandatory")
            GReturnValue = False
        End If

        If GReturnValue And Label.Value = "" Then
            'Champs obligatoire saisie
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 26, EError.EMandatoryLabel, GBasic.GDeclaration.EErrorLevel.Critical, "GSupport", "Mandatory")
            GReturnValue = False
        End If

        Mandatory = GReturnValue
    End Function

    Private _kind As GDevice.MediaKind
    Private kindRead As Boolean
    ''' <summary>
    ''' Computed once: kindRead caches the result, so later changes to SupportType_Code or
    ''' SupportType_CompanyCode are not reflected.
    ''' </summary>
    Public ReadOnly Property MediaKind As GDevice.MediaKind
        Get
            If kindRead Then
                Return _kind
            End If

            If String.IsNullOrEmpty(Me.SupportType_Code.Value) Then
                ' Assigning Nothing to an enum gives its default zero value; the same value is
                ' cached when the support type lookup finds nothing.
                _kind = Nothing
            Else
                Dim st As GSupportType = GSupportType.Find(Me.SupportType_CompanyCode.Value, Me.SupportType_Code.Value)

                If st Is Nothing Then
                    _kind = Nothing
                Else
                    _kind = st.Kind
                End If
            End If

            kindRead = True

            Return _kind
        End Get
    End Property

    ''' <summary>
    ''' Sets empty strings and False so Mandatory sees blanks rather than unset values. ExternalRef,
    ''' the SupportType fields and Ticket_MinUnit keep the values their constructors give.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        CompanyCode.Value = ""
        Code.Value = ""
        Label.Value = ""
        Ticket_CompanyCode.Value = ""
        Ticket_Code.Value = ""
        ' Both dates start at construction time; UpdateDate is refreshed later by ValidateUpdate.
        InsertDate.Value = Now()
        UpdateDate.Value = Now()
        Logo.Value = ""
        Duplicate.Value = False
    End Sub
    Public Sub New()
        MyBase.New()

        Class_Initialize_Renamed()
    End Sub
End Class
