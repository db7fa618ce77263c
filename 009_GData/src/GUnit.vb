' Models a unit record (company code, code, label, dates, status, reference unit with its count,
' external reference) and writes it through GGlobal.MTicket. AddNew and Update first check that
' company code, Code and Label are filled, and call MTicket only if that check passes; Update also
' stamps UpdateDate first. Localized labels go through MLocalizedLabel under the key company code,
' code, usage 0 and the EUnit object type. FindBestLabel picks a label from the expected language,
' then the default language, then the unit's own Label.
Option Explicit On

Public Class GUnit

    '******************************************************************************
    '*  Constant
    '******************************************************************************

    Private Const MyDomain As Global.GData.GDeclaration.EGDDomain = Global.GData.GDeclaration.EGDDomain.EGDDGUnit

    '******************************************************************************
    '*  Property Variables
    '******************************************************************************

    Private mvarCompanyCode As New Global.GBasic.GBString
    Private mvarCode As New Global.GBasic.GBString
    Private mvarLabel As New Global.GBasic.GBString
    Private mvarInsertDate As New Global.GBasic.GBDate
    Private mvarUpdateDate As New Global.GBasic.GBDate
    Private mvarStatus As System.Byte
    ''' <summary>
    ''' NumberOfRefUnit is not set by the constructor, so it keeps the value GBDouble is created
    ''' with; RefUnit starts as ERUNone.
    ''' </summary>
    Private mvarNumberOfRefUnit As New Global.GBasic.GBDouble
    Private mvarRefUnit As Global.GData.GDeclaration.ERefUnit
    Private mvarExternalRef As New Global.GBasic.GBString

    ''' <summary>
    ''' Passes the object name "Unit" to the shared GGData builder, so units follow the same list
    ''' rules as other GData objects; Company and WithSuppliers are forwarded unchanged.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As Global.GBasic.GItemList
        Return GGData.MakeDefaultItemList("Unit", Company, WithSuppliers)
    End Function

    Public Shared Function MakeItemListWithoutCode(ByVal Company As GCompany, ByVal WithSuppliers As Boolean) As Global.GBasic.GItemList
        Return GGData.MakeDefaultItemListWithoutCode("Unit", Company, WithSuppliers)
    End Function

    ''' <summary>
    ''' Lists units across all companies with no company filter (Nothing); the flag given to the
    ''' builder is True only when more than one company exists, so a NumberOfCompany of 1 gives
    ''' False.
    ''' </summary>
    Public Shared Function MakeItemListAllCompanies() As Global.GBasic.GItemList
        Return Global.GBasic.GItemList.MakeDefaultListCodeAndCompany(GGlobal.MDB, (GGlobal.GDI.NumberOfCompany > 1), "Unit", Nothing)
    End Function

    '******************************************************************************
    '****** Interface Of this collection                             Begin
    '******************************************************************************

    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        ' The unit reaches MTicket.AddNewUnit only when company code, Code and Label are all
        ' non-empty; otherwise False is returned and the error raised by Mandatory stays in
        ' GGlobal.GDI.Error.
        GResult = ValidateAddNew()
        If (GResult) Then
            GResult = GGlobal.MTicket.AddNewUnit(Me, GCommit)
        End If
        AddNew = GResult
    End Function

    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        ' ValidateDelete always returns True, so every delete request goes straight to
        ' MTicket.DeleteUnit and its result is returned.
        GResult = ValidateDelete()
        If (GResult) Then
            GResult = GGlobal.MTicket.DeleteUnit(Me, GCommit)
        End If
        Delete = GResult
    End Function

    Public Function GetAllTickets() As GCollectionGTicket
        ' Passes this unit itself as the category; GValidity makes the same call with itself.
        Return GGlobal.MTicket.GetAllTicketsFromCategory(Me)
    End Function

    ''' <summary>Updates the Unit in the DataBase.</summary>
    ''' <param name="GCommit">Enterprise "false" or only transaction "true".</param>
    ''' <returns>Successful "true" or Failed "false".</returns>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Dim GResult As Boolean

        ' ValidateUpdate stamps UpdateDate with the current time only when validation passes, so a
        ' rejected update leaves UpdateDate unchanged.
        GResult = ValidateUpdate()
        If (GResult) Then
            GResult = GGlobal.MTicket.UpdateUnit(Me, GCommit)
        End If
        Update = GResult
    End Function
    '******************************************************************************
    '****** Interface Of this collection                               End
    '******************************************************************************

    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GUnit)
        ' Returns a collection because several units can share one external reference.
        Return GGlobal.MTicket.FindUnitByExternalRef(ExternalRef)
    End Function

    Public Function DeleteLocalizedLabels(ByVal GCommit As Boolean) As Boolean
        ' Removes the labels in every language; units use a fixed usage of 0 and the EUnit object
        ' type, which is the same key that AddNewLocalizedLabel and the Find methods use.
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, Global.GData.GDeclaration.ELocalizationObjectType.EUnit, GCommit)
    End Function

    Public Function DeleteLocalizedLabel(ByVal Language As GDeclaration.EListLanguage, ByVal GCommit As Boolean) As Boolean
        ' Same key as DeleteLocalizedLabels, narrowed to one language.
        Return MLocalizedLabel.DeleteAll(CompanyCode, Code, 0, Global.GData.GDeclaration.ELocalizationObjectType.EUnit, Language, GCommit)
    End Function

    Public Function AddNewLocalizedLabel(ByVal LabelView As GLabelView, ByVal GCommit As Boolean) As Boolean
        Return MLocalizedLabel.AddNew(CompanyCode, Code, 0, LabelView, Global.GData.GDeclaration.ELocalizationObjectType.EUnit, GCommit)
    End Function

    ''' <summary>
    ''' Error identifiers passed to GDI.Error.Init by Mandatory; under VB's default numbering they
    ''' are 0, 1 and 2 in declaration order.
    ''' </summary>
    Private Enum EError
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryLabel
    End Enum

    Public Property ExternalRef() As Global.GBasic.GBString
        Get
            ExternalRef = mvarExternalRef
        End Get
        Set(ByVal Value As Global.GBasic.GBString)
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

    Public Property Label() As Global.GBasic.GBString
        Get
            Label = mvarLabel
        End Get
        Set(ByVal Value As Global.GBasic.GBString)
            mvarLabel = Value
        End Set
    End Property

    Public Property Code() As Global.GBasic.GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As Global.GBasic.GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property CompanyCode() As Global.GBasic.GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As Global.GBasic.GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property InsertDate() As Global.GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As Global.GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property UpdateDate() As Global.GBasic.GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As Global.GBasic.GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    Public Property NumberOfRefUnit() As Global.GBasic.GBDouble
        Get
            NumberOfRefUnit = mvarNumberOfRefUnit
        End Get
        Set(ByVal Value As Global.GBasic.GBDouble)
            mvarNumberOfRefUnit = Value
        End Set
    End Property

    Public Property RefUnit() As Global.GData.GDeclaration.ERefUnit
        Get
            RefUnit = mvarRefUnit
        End Get
        Set(ByVal Value As Global.GData.GDeclaration.ERefUnit)
            mvarRefUnit = Value
        End Set
    End Property

    '******************************************************************************
    '****** Private Method                                           Begin
    '******************************************************************************

    Private Function Mandatory() As Boolean
        ' Checks company code, Code and Label in that order and reports only the first empty one,
        ' because each later test needs GResult still True. For example, with a company set and
        ' both Code and Label empty, only EMandatoryCode is raised.
        Dim GResult As Boolean = True

        If (mvarCompanyCode.Value = "") Then
            GGlobal.GDI.Error.Init( _
                GGlobal.MMessage, _
                20, _
                EError.EMandatoryCompanyCode, _
                Global.GBasic.GDeclaration.EErrorLevel.ELError, _
                "GUnit", _
                "Mandatory")
            GResult = False
        End If
        If ((GResult) And (mvarCode.Value = "")) Then
            GGlobal.GDI.Error.Init( _
                GGlobal.MMessage, _
                20, _
                EError.EMandatoryCode, _
                Global.GBasic.GDeclaration.EErrorLevel.ELError, _
                "GUnit", _
                "Mandatory")
            GResult = False
        End If
        If ((GResult) And (mvarLabel.Value = "")) Then
            GGlobal.GDI.Error.Init( _
                GGlobal.MMessage, _
                20, _
                EError.EMandatoryLabel, _
                Global.GBasic.GDeclaration.EErrorLevel.ELError, _
                "GUnit", _
                "Mandatory")
            GResult = False
        End If
        Mandatory = GResult
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    Private Function ValidateUpdate() As Boolean
        Dim GResult As Boolean

        GResult = Mandatory()
        If (GResult) Then
            UpdateDate.Value = Now
        End If
        ValidateUpdate = GResult
    End Function

    Private Function ValidateAddNew() As Boolean
        ' Adding needs only the mandatory fields and does not touch the dates, so InsertDate and
        ' UpdateDate keep the time the object was constructed.
        ValidateAddNew = Mandatory()
    End Function

    '******************************************************************************
    '****** Language Service
    '******************************************************************************
    Private Shared Function FindBestLocalizedLabel( _
        ByVal CompanyCode As Global.GBasic.GBString, _
        ByVal Code As Global.GBasic.GBString, _
        ByVal ExpectedLanguage As Global.GData.GDeclaration.EListLanguage, _
        ByRef Label As GLabelView) As Boolean

        ' Tries the expected language first, then the company default language. The second query
        ' is skipped when both are the same, so one record is not looked up twice. For example, if
        ' the expected language is L, the default is D and no L label exists, the D label is
        ' returned; the result is False only when neither exists.
        If (FindUnitLabel(CompanyCode, Code, ExpectedLanguage, Label) _
        ) Then Return True
        If (ExpectedLanguage <> GGlobal.GDI.DefaultLanguage) Then
            If (FindUnitLabel(CompanyCode, Code, GGlobal.GDI.DefaultLanguage, Label) _
            ) Then Return True
        End If
        Return False
    End Function

    Public Shared Function FindUnitLabel( _
ByVal CompanyCode As Global.GBasic.GBString, _
ByVal Code As Global.GBasic.GBString, _
ByVal Language As Global.GData.GDeclaration.EListLanguage, _
ByRef label As GLabelView) As Boolean
        ' Usage is fixed at 0 for units; the shared MLocalizedLabel store tells object kinds apart
        ' by ELocalizationObjectType.EUnit.
        Return MLocalizedLabel.Find(CompanyCode, Code, 0, Language, _
            Global.GData.GDeclaration.ELocalizationObjectType.EUnit, label)
    End Function

    Public Shared Function FindAllLabels( _
        ByVal CompanyCode As Global.GBasic.GBString, _
        ByVal Code As Global.GBasic.GBString) As GLabelView()
        ' Returns every stored language for the unit under the same key.
        Return MLocalizedLabel.FindAll(CompanyCode, Code, _
            0, Global.GData.GDeclaration.ELocalizationObjectType.EUnit)
    End Function

    ''' <summary>
    ''' Gives a new unit empty key and label strings, so Mandatory rejects it until they are filled.
    ''' Both dates get the current time, RefUnit is set to no reference unit, and status is 1.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarLabel.Value = ""
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now
        RefUnit = GDeclaration.ERefUnit.ERUNone
        mvarStatus = 1
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

    Public Shared Function FindBestLabel(ByVal CompanyCode As Global.GBasic.GBString, _
       ByVal Code As Global.GBasic.GBString, ByVal ExpectedLanguage As _
       Global.GData.GDeclaration.EListLanguage, ByRef Label As GLabelView) As _
       Boolean
        ' Used only on the last fallback; its Label is read once GDI.FindUnit succeeds.
        Dim AUnit As New GUnit

        ' Tries the expected language, then the default language, then the stored unit's own Label
        ' tagged with the default language. Returns False only when no localized label exists and
        ' FindUnit cannot find the unit.
        If (FindBestLocalizedLabel(CompanyCode, Code, ExpectedLanguage, Label) _
        ) Then Return True
        If (GGlobal.GDI.FindUnit(CompanyCode, Code, AUnit) _
        ) Then
            ' The fallback writes into the caller's Label object, so it must already refer to a
            ' GLabelView instance.
            Label.Label = AUnit.Label.Value
            Label.Language = GGlobal.GDI.DefaultLanguage
            Return True
        End If
        Return False
    End Function

    Public Shared Function FindBestLabel(ByVal Unit As GUnit, ByVal _
       ExpectedLanguage As Global.GData.GDeclaration.EListLanguage) As GLabelView
        ' Unlike the other overload, this one never fails and never reloads the unit. The fallback
        ' uses the Label already held by the Unit argument, and a fresh GLabelView is always
        ' returned.
        Dim Result As New GLabelView
        If Not FindBestLocalizedLabel(Unit.CompanyCode, Unit.Code, ExpectedLanguage, _
        Result) Then
            Result.Label = Unit.Label.Value
            Result.Language = GGlobal.GDI.DefaultLanguage
        End If
        Return Result
    End Function

End Class
