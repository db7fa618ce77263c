' Represents one product type record: company code, code, label, status, sort order, external
' reference and timestamps, kept in private fields behind properties. AddNew and Update run
' Mandatory before handing the object to GGlobal.MTicket, and Update also stamps UpdateDate;
' Delete passes ValidateDelete first. Find and the FindFirst/FindNext pair fill this instance from
' storage. Localized labels are stored through MLocalizedLabel. FindBestLabel falls back from the
' requested language to the default language, then to the record's own label, and ToString formats
' code and label by the company's data presentation setting.
Option Strict Off
Option Explicit On
Imports GBasic.GGlobalError
Imports GBasic.GDeclaration

Imports GBasic.GGlobal

Public Class GProductType

    Private Const MyDomain As GDeclaration.EGDDomain = GDeclaration.EGDDomain.EGDDGProductType

    Private mvarCompanyCode As New GBasic.GBString ' local copy
    Private mvarCode As New GBasic.GBString ' local copy
    Private mvarLabel As New GBasic.GBString ' local copy
    Private mvarInsertDate As New GBasic.GBDate ' local copy
    Private mvarUpdateDate As New GBasic.GBDate ' local copy
    ''' <summary>
    ''' Starts at 1 for a new object.
    ''' </summary>
    Private mvarStatus As Byte ' local copy
    Private mvarExternalRef As New GBasic.GBString
    Private mvarSortOrder As Long


    ''' <summary>
    ''' Standard item lists over the ProductType table for one company; the WithoutCode variant
    ''' comes from GGData's matching routine.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemList = GGData.MakeDefaultItemList("ProductType", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        MakeItemListWithoutCode = GGData.MakeDefaultItemListWithoutCode("ProductType", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Lists the product types of all companies; the company appears in each entry only when more
    ''' than one company exists.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As GBasic.GItemList
        MakeItemListAllCompanies = GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, (GGlobal.GDI.NumberOfCompany > 1), "ProductType", Nothing)
    End Function


    ''' <summary>
    ''' Nothing reaches MTicket unless Mandatory passes; dates are not restamped here, so they keep
    ''' their values, by default the construction time.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim ok As Boolean

        ok = ValidateAddNew()
        If ok Then
            ok = GGlobal.MTicket.AddNewProductType(Me, GCommit)
        End If
        AddNew = ok
    End Function

    ''' <summary>
    ''' On success MTicket fills this instance with the stored record.
    ''' </summary>
    Public Function Find(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As Boolean
        Find = GGlobal.MTicket.FindProductType(CompanyCode, Code, Me)
    End Function

    ''' <summary>
    ''' Equivalent to the next overload with WithCompanySuppliers set to True.
    ''' </summary>
    <Obsolete()>
    Public Function FindFirst(ByRef CompanyCode As GBasic.GBString) As Boolean
        FindFirst = GGlobal.GDI.FindFirstProductType(CompanyCode, True, Me)
    End Function
    Public Function FindFirst(ByRef CompanyCode As GBasic.GBString, ByVal WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.GDI.FindFirstProductType(CompanyCode, WithCompanySuppliers, Me)
    End Function
    ''' <summary>
    ''' Unlike the CompanyCode overloads this one goes through MTicket; keep calling FindNext on the
    ''' same instance until it returns False.
    ''' </summary>
    Public Function FindFirst(ByRef Company As GCompany, ByVal WithCompanySuppliers As Boolean) As Boolean
        FindFirst = GGlobal.MTicket.FindFirstProductType(Company, WithCompanySuppliers, Me)
    End Function
    Public Function FindNext() As Boolean
        FindNext = GGlobal.MTicket.FindNextProductType(Me)
    End Function


    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GProductType)
        Return GGlobal.MTicket.FindProductTypeByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' ValidateDelete returns True in every case here, so the outcome is MTicket's.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim ok As Boolean

        ok = ValidateDelete()
        If ok Then
            ok = GGlobal.MTicket.DeleteProductType(Me, GCommit)
        End If
        Delete = ok
    End Function


    Public Function GetAllTickets() As GCollectionGTicket
        GetAllTickets = GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    ''' <summary>
    ''' Mandatory must pass; UpdateDate is then set to Now before MTicket writes the record.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim ok As Boolean

        ok = ValidateUpdate()
        If ok Then
            ok = GGlobal.MTicket.UpdateProductType(Me, GCommit)
        End If
        Update = ok
    End Function


    Public Property SortOrder() As Long
        Get
            SortOrder = mvarSortOrder
        End Get
        Set(ByVal Value As Long)
            mvarSortOrder = Value
        End Set
    End Property
    Public Property ExternalRef() As GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarExternalRef = Value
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


    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    ''' <summary>
    ''' Checks company code, code and label in that order and records an error for the first empty
    ''' one.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim ok As Boolean
        ok = True

        If mvarCompanyCode.Value = "" Then
            ' Errors use the EMDGProductCategory message domain with the EError value as the
            ' message number.
            GGlobal.GDI.Error.Init(GGlobal.MMessage, CInt(MessageDomin.EMDGProductCategory), CInt(EError.EMandatoryCompanyCode), GBasic.GDeclaration.EErrorLevel.ELError, "GProductType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        ' The ok guard reports only the first missing value: with both code and label empty, only
        ' EMandatoryCode is raised.
        If ok And (mvarCode.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, CInt(MessageDomin.EMDGProductCategory), CInt(EError.EMandatoryCode), GBasic.GDeclaration.EErrorLevel.ELError, "GProductType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        If ok And (mvarLabel.Value = "") Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, CInt(MessageDomin.EMDGProductCategory), CInt(EError.EMandatoryLabel), GBasic.GDeclaration.EErrorLevel.ELError, "GProductType", "Mandatory", "", "", 0, "")
            ok = False
        End If
        Mandatory = ok
    End Function

    Private Function ValidateDelete() As Boolean
        Dim ok As Boolean


        ok = True

        '** Start of customizable code (Delete)

        '** Add here specific code to test if deletion is Allowed
        '** In this case, exit with ok = false
        '** End of customizable code

        ValidateDelete = ok
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim ok As Boolean

        ok = Mandatory()
        If ok Then
            UpdateDate.Value = Now
        End If
        ValidateUpdate = ok
    End Function

    Private Function ValidateAddNew() As Boolean
        ValidateAddNew = Mandatory()
    End Function


    ''' <summary>
    ''' Empty strings, both dates at Now and Status 1; ExternalRef and SortOrder keep their field
    ''' defaults.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        mvarStatus = 1
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    '@@LocalizedLabel
    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        ' Labels are keyed by company code, code and a fixed 0 under object type EProductType;
        ' this overload removes every language, the next one only the given language.
        DeleteLocalizedLabels = MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, ELocalizationObjectType.EProductType, GCommit)
    End Function
    Public Function DeleteLocalizedLabel(ByVal Language As EListLanguage, ByVal GCommit As Boolean) As Boolean
        DeleteLocalizedLabel = MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, ELocalizationObjectType.EProductType, Language, GCommit)
    End Function
    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        AddNewLocalizedLabel = MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, ELocalizationObjectType.EProductType, GCommit)
    End Function
    ''' <summary>
    ''' Search order: localized label in the expected language, then in the default language, then
    ''' the stored record's own label tagged with the default language. Returns False only when the
    ''' product type itself cannot be found.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        Dim ProductType As New GProductType

        If FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            FindBestLabel = True
        Else
            If GGlobal.GDI.FindProductType(CompanyCode, Code, ProductType) Then
                ' Label must already be a GLabelView here, since its members are set directly.
                Label.Label = ProductType.Label.Value
                Label.Language = GGlobal.GDI.DefaultLanguage
                FindBestLabel = True
            Else
                FindBestLabel = False
            End If
        End If
    End Function
    ''' <summary>
    ''' Always returns a label: without a localized one it uses the passed object's Label and the
    ''' default language, without rereading the record.
    ''' </summary>
    Public Shared Function FindBestLabel(ByVal ProductType As GProductType, ByVal ExpectedLanguage As EListLanguage) As GLabelView
        Dim Label As New GLabelView()

        If Not FindBestLocalizedLabel(ProductType.CompanyCode, ProductType.Code, ExpectedLanguage, Label) Then
            Label.Label = ProductType.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
        End If
        FindBestLabel = Label
    End Function
    ''' <summary>
    ''' Example: a non-default language with no entry makes a second lookup in the default language;
    ''' asking for the default language itself makes just one lookup.
    ''' </summary>
    Private Shared Function FindBestLocalizedLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal ExpectedLanguage As EListLanguage, ByRef Label As GLabelView) As Boolean
        If FindProductTypeLabel(CompanyCode, Code, ExpectedLanguage, Label) Then
            FindBestLocalizedLabel = True
        Else
            ' Skips a repeat of the lookup that just failed when the expected language already is
            ' the default.
            If ExpectedLanguage <> GGlobal.GDI.DefaultLanguage Then
                If FindProductTypeLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) Then
                    FindBestLocalizedLabel = True
                Else
                    FindBestLocalizedLabel = False
                End If
            Else
                FindBestLocalizedLabel = False
            End If
        End If
    End Function
    Public Shared Function FindProductTypeLabel(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString, ByVal Language As EListLanguage, ByRef label As GLabelView) As Boolean
        FindProductTypeLabel = MLocalizedLabel.Find(CompanyCode, Code, 0, Language, ELocalizationObjectType.EProductType, label)
    End Function
    Public Shared Function FindAllLabels(ByVal CompanyCode As GBasic.GBString, ByVal Code As GBasic.GBString) As GLabelView()
        FindAllLabels = MLocalizedLabel.FindAll(CompanyCode, Code, 0, ELocalizationObjectType.EProductType)
    End Function

    ''' <summary>
    ''' With Code PT1 and Label Adult: ERName gives 'Adult', ERCodeName 'PT1 Adult', ERNameCode
    ''' 'Adult (PT1)'.
    ''' </summary>
    Public Overrides Function ToString() As String
        Dim dp As GDataPresentation = GDataProxy.GetDataPresentation(CompanyCode.Value, GDeclaration.EDataType.EDTProductCategory)
        If dp IsNot Nothing Then
            Select Case dp.Representation
                Case ERepresentation.ERName
                    Return mvarLabel.Value
                Case ERepresentation.ERCodeName
                    Return mvarCode.Value & " " & mvarLabel.Value
                Case ERepresentation.ERNameCode
                    Return mvarLabel.Value & " (" & mvarCode.Value & ")"
            End Select
        End If
        ' When the company has no data presentation or another representation is set,
        ' Object.ToString returns the type name.
        Return MyBase.ToString()
    End Function

End Class
