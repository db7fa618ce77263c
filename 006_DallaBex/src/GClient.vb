' Holds one client record as a set of wrapped string, date and boolean values, and sends its
' persistence and lookup requests to the MClient module, usually passing itself along. AddNew,
' Update and Delete first run a private validation step. When that step fails, it reports through
' GGCI.Error and returns False, and MClient is not called. The one-argument AddNew and Update and
' the parameterless GetAllMiles use the shared GGCI.MDB connection. The other overloads take a
' GMDB from the caller or pass none. Dates are written into the object during these calls:
' InsertDate on every AddNew, and UpdateDate on an Update whose mandatory fields pass.
Option Strict Off
Option Explicit On

Imports GBasic
Imports GDeclaration
Imports GData
Imports GGlobal
Imports GSale
Imports GGQuery
Imports GDevice
Imports GGCardSystem

<System.Runtime.InteropServices.ProgId("GClient_NET.GClient")> Public Class GClient

    ''' <summary>
    ''' Error numbers passed to GGCI.Error.Init. As implicit enum values they run from 0 for
    ''' EMandatoryCompanyCode to 3 for EMilesOwnerCardUsedCannotBeDeleted, so inserting or
    ''' reordering members changes the numbers reported for existing errors.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCompanyCode
        EMandatoryCode
        EMandatoryName
        EMilesOwnerCardUsedCannotBeDeleted
    End Enum
    ''' <summary>
    ''' Backing fields for the public properties. Each is created with New, so a getter returns
    ''' Nothing only if a caller stored Nothing through the setter. Class_Initialize_Renamed then
    ''' gives them their starting values.
    ''' </summary>
    Private mvarCompanyCode As New GBString 'local copy
    Private mvarCode As New GBString 'local copy
    Private mvarName As New GBString 'local copy
    Private mvarSurName As New GBString 'local copy
    Private mvarSex As New GBString 'local copy
    Private mvarBirthDate As New GBDate 'local copy
    Private mvarMailing As New GBBoolean 'local copy
    Private mvarCommercialMailing As New GBBoolean 'local copy
    Private mvarThirdPartMailing As New GBBoolean 'local copy
    Private mvarAddress1 As New GBString 'local copy
    Private mvarAddress2 As New GBString 'local copy
    Private mvarAddress3 As New GBString 'local copy
    Private mvarAddress4 As New GBString 'local copy
    Private mvarPostCode As New GBString 'local copy
    Private mvarTown As New GBString 'local copy
    Private mvarCountry_ListCode As New GBString 'local copy
    Private mvarNationality_ListCode As New GBString 'local copy
    Private mvarTelephonNumber As New GBString 'local copy
    Private mvarMobilNumber As New GBString 'local copy
    Private mvarFaxNumber As New GBString 'local copy
    Private mvarMail As New GBString 'local copy
    Private mvarIdentity_ListCode As New GBString 'local copy
    Private mvarIdentityNum As New GBString 'local copy
    Private mvarComment As New GBString 'local copy
    Private mvarHeading_ListCode As New GBString 'local copy
    Private mvarContractCustomer_CompanyCode As New GBString 'local copy
    Private mvarContractCustomer_Code As New GBString 'local copy
    Private mvarValid As New GBBoolean 'local copy
    Private mvarInsertDate As New GBDate
    Private mvarUpdateDate As New GBDate 'local copy
    Private mvarClientType As New GBString 'local copy
    Private mvarCExternalRef As New GBString 'local copy
    Private mvarNPAI As New GBBoolean 'local copy
    ''' <summary>
    ''' A plain enum value rather than a wrapper object, so it has no null state and is copied on
    ''' every read; it starts as ECQOneCard.
    ''' </summary>
    Private mvarCardQuantity As GDeclaration.ECardQuantity 'local copy
    ''' <summary>
    ''' Badge that IsCardValid checks. Nothing in this class assigns it, so callers must set it
    ''' first; while it is Nothing, IsCardValid returns False.
    ''' </summary>
    Public CurrentBadgeHisto As GBadgeHisto

    ''' <summary>
    ''' Delegates to the GMDB overload with the shared GGCI.MDB connection.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean) As Boolean
        AddNew = AddNew(GCommit, GGCI.MDB)
    End Function
    ''' <summary>
    ''' Validation runs first. InsertDate is then stamped with the current time whether or not
    ''' validation passed, and MClient.AddNewClient is called only on success. A validation failure
    ''' returns False with its error already initialised in GGCI.Error.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean, ByVal MyMdb As GMDB) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateAddNew()
        Me.InsertDate.Value = Now
        If MyBoolean Then MyBoolean = MClient.AddNewClient(Me, GCommit, MyMdb)

        AddNew = MyBoolean
    End Function

    ''' <summary>
    ''' Same sequence as the GMDB overload, but InsertDate receives InDate.Value, so later changes
    ''' to InDate do not move the client's date. AddNewClient is called here without a database
    ''' argument.
    ''' </summary>
    Public Function AddNew(ByVal GCommit As Boolean, ByVal InDate As GBDate) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateAddNew()
        Me.InsertDate.Value = InDate.Value
        If MyBoolean Then MyBoolean = MClient.AddNewClient(Me, GCommit)

        AddNew = MyBoolean
    End Function

    ''' <summary>
    ''' Delete does not check the mandatory fields. It stops only when ValidateDelete reports the
    ''' miles-card condition and otherwise returns MClient.DeleteClient's result.
    ''' </summary>
    Public Function Delete(ByVal GCommit As Boolean) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateDelete()
        If MyBoolean Then MyBoolean = MClient.DeleteClient(Me, GCommit)

        Delete = MyBoolean
    End Function

    ''' <summary>
    ''' Delegates to the GMDB overload with GGCI.MDB.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean) As Boolean
        Update = Update(GCommit, GGCI.MDB)
    End Function
    ''' <summary>
    ''' ValidateUpdate both checks the mandatory fields and, on success, sets UpdateDate to now, so
    ''' the object that MClient.UpdateClient receives carries the time of this call.
    ''' </summary>
    Public Function Update(ByVal GCommit As Boolean, ByVal MyMdb As GMDB) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = ValidateUpdate()
        If MyBoolean Then MyBoolean = MClient.UpdateClient(Me, GCommit, MyMdb)

        Update = MyBoolean
    End Function

    ''' <summary>
    ''' The picture methods run no validation and return MClient's result unchanged.
    ''' </summary>
    Public Function AddNewPicture() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = MClient.AddNewPicture(Me)

        AddNewPicture = MyBoolean

    End Function

    Public Function DeletePicture(ByVal GCommit As Boolean) As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = MClient.DeletePicture(Me, GCommit)

        DeletePicture = MyBoolean

    End Function

    ''' <summary>
    ''' Works only from the two codes passed in and reads none of this object's fields. The result
    ''' is the untyped Object produced by MClient.WhatIsFamily.
    ''' </summary>
    Public Function WhatIsFamily(ByRef CompanyCode As GBString, ByRef ClientCode As GBString) As Object

        WhatIsFamily = MClient.WhatIsFamily(CompanyCode, ClientCode)

    End Function
    Public Function IsCardValid() As Boolean
        ' Exit Function before any assignment returns the Boolean default False, so a missing
        ' badge reads as an invalid card rather than raising an error.
        If CurrentBadgeHisto Is Nothing Then Exit Function
        ' Validity depends on this client's company code and code together with the current badge
        ' number.
        IsCardValid = MClient.IsValid(CompanyCode, Code, CurrentBadgeHisto.NumBadge)

    End Function
    ''' <summary>
    ''' Only the client code is passed, not the company code; PhotoPath below does the same with the
    ''' GBString field itself.
    ''' </summary>
    Public Function IsPhotoExist() As Boolean
        IsPhotoExist = MClient.IsPhotoExist(Code)
    End Function

    Public Function PhotoPath() As String
        PhotoPath = MClient.ClientPhotoPath(mvarCode)
    End Function

    ''' <summary>
    ''' Passes this client, the archive date, and the source and destination work tables for both
    ''' sales and payments to MClient. Every argument is ByRef, so MClient can change the caller's
    ''' variables, including GCommit.
    ''' </summary>
    Public Function TransferSaleAndPayment(ByRef ArchiveDate As GBDate, ByRef SaleSourceTable As EOrderWorkTable, ByRef SaleDestinationTable As EOrderWorkTable, ByRef PaymentSourceTable As EPaymentOrderWorkTable, ByRef PaymentDestinationTable As EPaymentOrderWorkTable, ByRef GCommit As Boolean) As Boolean
        TransferSaleAndPayment = MClient.TransferSaleAndPayment(Me, ArchiveDate, SaleSourceTable, SaleDestinationTable, PaymentSourceTable, PaymentDestinationTable, GCommit)
    End Function

    ''' <summary>
    ''' Wrapper-typed getters return the stored instance itself, so writes such as
    ''' Me.InsertDate.Value = Now change this client's field. Setters replace the stored instance
    ''' with the caller's.
    ''' </summary>
    Public Property CompanyCode() As GBString
        Get
            CompanyCode = mvarCompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarCompanyCode = Value
        End Set
    End Property

    Public Property Code() As GBString
        Get
            Code = mvarCode
        End Get
        Set(ByVal Value As GBString)
            mvarCode = Value
        End Set
    End Property

    Public Property Name() As GBString
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As GBString)
            mvarName = Value
        End Set
    End Property

    Public Property SurName() As GBString
        Get
            SurName = mvarSurName
        End Get
        Set(ByVal Value As GBString)
            mvarSurName = Value
        End Set
    End Property

    Public Property Sex() As GBString
        Get
            Sex = mvarSex
        End Get
        Set(ByVal Value As GBString)
            mvarSex = Value
        End Set
    End Property

    Public Property BirthDate() As GBDate
        Get
            BirthDate = mvarBirthDate
        End Get
        Set(ByVal Value As GBDate)
            mvarBirthDate = Value
        End Set
    End Property

    Public Property Mailing() As GBBoolean
        Get
            Mailing = mvarMailing
        End Get
        Set(ByVal Value As GBBoolean)
            mvarMailing = Value
        End Set
    End Property
    Public Property CommercialMailing() As GBBoolean
        Get
            CommercialMailing = mvarCommercialMailing
        End Get
        Set(ByVal Value As GBBoolean)
            mvarCommercialMailing = Value
        End Set
    End Property
    Public Property ThirdPartMailing() As GBBoolean
        Get
            ThirdPartMailing = mvarThirdPartMailing
        End Get
        Set(ByVal Value As GBBoolean)
            mvarThirdPartMailing = Value
        End Set
    End Property
    Public Property Address1() As GBString
        Get
            Address1 = mvarAddress1
        End Get
        Set(ByVal Value As GBString)
            mvarAddress1 = Value
        End Set
    End Property

    Public Property Address2() As GBString
        Get
            Address2 = mvarAddress2
        End Get
        Set(ByVal Value As GBString)
            mvarAddress2 = Value
        End Set
    End Property

    Public Property Address3() As GBString
        Get
            Address3 = mvarAddress3
        End Get
        Set(ByVal Value As GBString)
            mvarAddress3 = Value
        End Set
    End Property

    Public Property Address4() As GBString
        Get
            Address4 = mvarAddress4
        End Get
        Set(ByVal Value As GBString)
            mvarAddress4 = Value
        End Set
    End Property

    Public Property PostCode() As GBString
        Get
            PostCode = mvarPostCode
        End Get
        Set(ByVal Value As GBString)
            mvarPostCode = Value
        End Set
    End Property

    Public Property Town() As GBString
        Get
            Town = mvarTown
        End Get
        Set(ByVal Value As GBString)
            mvarTown = Value
        End Set
    End Property

    Public Property Country_ListCode() As GBString

        Get
            Country_ListCode = mvarCountry_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarCountry_ListCode = Value
        End Set
    End Property

    Public Property Nationality_ListCode() As GBString
        Get
            Nationality_ListCode = mvarNationality_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarNationality_ListCode = Value
        End Set
    End Property

    Public Property TelephonNumber() As GBString
        Get
            TelephonNumber = mvarTelephonNumber
        End Get
        Set(ByVal Value As GBString)
            mvarTelephonNumber = Value
        End Set
    End Property

    Public Property MobilNumber() As GBString
        Get
            MobilNumber = mvarMobilNumber
        End Get
        Set(ByVal Value As GBString)
            mvarMobilNumber = Value
        End Set
    End Property

    Public Property FaxNumber() As GBString
        Get
            FaxNumber = mvarFaxNumber
        End Get
        Set(ByVal Value As GBString)
            mvarFaxNumber = Value
        End Set
    End Property

    Public Property Mail() As GBString
        Get
            Mail = mvarMail
        End Get
        Set(ByVal Value As GBString)
            mvarMail = Value
        End Set
    End Property

    Public Property Identity_ListCode() As GBString
        Get
            Identity_ListCode = mvarIdentity_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarIdentity_ListCode = Value
        End Set
    End Property

    Public Property IdentityNum() As GBString
        Get
            IdentityNum = mvarIdentityNum
        End Get
        Set(ByVal Value As GBString)
            mvarIdentityNum = Value
        End Set
    End Property

    Public Property Comment() As GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Heading_ListCode() As GBString
        Get
            Heading_ListCode = mvarHeading_ListCode
        End Get
        Set(ByVal Value As GBString)
            mvarHeading_ListCode = Value
        End Set
    End Property

    Public Property ContractCustomer_Code() As GBString
        Get
            ContractCustomer_Code = mvarContractCustomer_Code
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomer_Code = Value
        End Set
    End Property

    Public Property ContractCustomer_CompanyCode() As GBString
        Get
            ContractCustomer_CompanyCode = mvarContractCustomer_CompanyCode
        End Get
        Set(ByVal Value As GBString)
            mvarContractCustomer_CompanyCode = Value
        End Set
    End Property

    Public Property Valid() As GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBBoolean)
            mvarValid = Value
        End Set
    End Property

    ''' <summary>
    ''' Update overwrites this value with the current time once the mandatory fields pass.
    ''' </summary>
    Public Property UpdateDate() As GBDate
        Get
            UpdateDate = mvarUpdateDate
        End Get
        Set(ByVal Value As GBDate)
            mvarUpdateDate = Value
        End Set
    End Property

    ''' <summary>
    ''' Every AddNew overload overwrites this value, so a date set beforehand does not survive
    ''' AddNew; pass a GBDate to AddNew to choose the date.
    ''' </summary>
    Public Property InsertDate() As GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property ClientType() As GBString
        Get
            ClientType = mvarClientType
        End Get
        Set(ByVal Value As GBString)
            mvarClientType = Value
        End Set
    End Property

    Public Property CExternalRef() As GBString
        Get
            CExternalRef = mvarCExternalRef
        End Get
        Set(ByVal Value As GBString)
            mvarCExternalRef = Value
        End Set
    End Property

    Public Property NPAI() As GBBoolean
        Get
            NPAI = mvarNPAI
        End Get
        Set(ByVal Value As GBBoolean)
            mvarNPAI = Value
        End Set
    End Property

    Public Property CardQuantity() As GDeclaration.ECardQuantity
        Get
            CardQuantity = mvarCardQuantity
        End Get
        Set(ByVal Value As GDeclaration.ECardQuantity)
            mvarCardQuantity = Value
        End Set
    End Property

    ''' <summary>
    ''' Fields are checked in the order company code, code, name, and each test is guarded by
    ''' MyBoolean, so only the first missing field is reported. For example, with CompanyCode and
    ''' Name both empty, only EMandatoryCompanyCode is initialised and Name is never tested. The
    ''' test is equality with the empty string, so a value made of spaces passes.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        If MyBoolean And mvarCompanyCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        If MyBoolean And mvarCode.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        If MyBoolean And mvarName.Value = "" Then
            GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GClient", "Mandatory", "", "", 0, "")
            MyBoolean = False
        End If
        Mandatory = MyBoolean

    End Function

    Private Function ValidateDelete() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        ' The MClient query must return False for deletion to proceed. A True answer becomes
        ' MyBoolean False, which initialises the error below and makes Delete return False.
        MyBoolean = Not MClient.UniqueMilesCardOwnerDefinesContractOnLinkedMilesCards(CompanyCode, Code)
        If Not MyBoolean Then GGCI.Error.Init(MMessage, EGGCDomain.EGGCGClient, Error_Renamed.EMilesOwnerCardUsedCannotBeDeleted, GBasic.GDeclaration.EErrorLevel.ELError, "GClient", "ValidateDelete", "", "", 0, "")

        ValidateDelete = MyBoolean

    End Function

    Private Function ValidateUpdate() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = Mandatory()
        ' The stamp happens inside validation and only on success, so a failed update leaves
        ' UpdateDate unchanged.
        If MyBoolean Then Me.UpdateDate.Value = Now

        ValidateUpdate = MyBoolean

    End Function

    ''' <summary>
    ''' Adding a client requires only the mandatory fields; the InsertDate stamp is done by the
    ''' AddNew overloads themselves.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim MyBoolean As Boolean
        MyBoolean = True

        MyBoolean = Mandatory()

        ValidateAddNew = MyBoolean
    End Function
    ''' <summary>
    ''' Starting values for a new client: empty text fields, the current time for birth, insert and
    ''' update dates, Valid True, the three mailing flags and NPAI False, and one card. ClientType
    ''' is not assigned here and keeps whatever a new GBString holds.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarCompanyCode.Value = ""
        mvarCode.Value = ""
        mvarName.Value = ""
        mvarSurName.Value = ""
        mvarSex.Value = ""
        ' BirthDate starts at the moment of construction rather than empty, so a client created
        ' without a birth date carries today's date.
        mvarBirthDate.Value = Now
        mvarMailing.Value = False
        mvarAddress1.Value = ""
        mvarAddress2.Value = ""
        mvarAddress3.Value = ""
        mvarAddress4.Value = ""
        mvarPostCode.Value = ""
        mvarTown.Value = ""
        mvarNationality_ListCode.Value = ""
        mvarCountry_ListCode.Value = ""
        mvarTelephonNumber.Value = ""
        mvarMobilNumber.Value = ""
        mvarFaxNumber.Value = ""
        mvarMail.Value = ""
        mvarIdentity_ListCode.Value = ""
        mvarIdentityNum.Value = ""
        mvarComment.Value = ""
        mvarHeading_ListCode.Value = ""
        mvarContractCustomer_Code.Value = ""
        mvarContractCustomer_CompanyCode.Value = ""
        mvarValid.Value = True
        mvarInsertDate.Value = Now
        mvarUpdateDate.Value = Now

        mvarCExternalRef.Value = ""
        mvarNPAI.Value = False
        mvarCardQuantity = ECardQuantity.ECQOneCard

        mvarCommercialMailing.Value = False
        mvarThirdPartMailing.Value = False
    End Sub
    ''' <summary>
    ''' Fills every field with its default at construction.
    ''' </summary>
    Public Sub New()
        Class_Initialize_Renamed()
    End Sub
    ''' <summary>
    ''' Miles history read through the shared GGCI.MDB connection; the next overload takes the
    ''' caller's connection instead.
    ''' </summary>
    Public Function GetAllMiles() As List(Of GMileHisto)
        GetAllMiles = MClient.GetAllMileHisto(Me, GGCI.MDB)
    End Function
    Public Function GetAllMiles(ByVal MyMdb As GMDB) As List(Of GMileHisto)
        GetAllMiles = MClient.GetAllMileHisto(Me, MyMdb)
    End Function
    ''' <summary>
    ''' Each miles forward below passes this client to MClient and returns the answer unchanged.
    ''' </summary>
    Public Function GetMilesAmount() As Integer
        Return MClient.GetMilesAmount(Me)
    End Function

    Public Function ExistAtLeastOneMileHisto() As Boolean
        Return MClient.ExistAtLeastOneMileHisto(Me)
    End Function
    Public Function ExistAtLeastOneMileCardOwner() As Boolean
        Return MClient.ExistAtLeastOneMileCardOwner(Me)
    End Function

    Public Function ExistAtLeastOneMileCardLinked() As Boolean
        Return MClient.ExistAtLeastOneMileCardLinked(Me)
    End Function
    ''' <summary>
    ''' Both codes are ByRef so MClient can fill them; the Boolean result comes from MClient.
    ''' </summary>
    Public Function GetOwnerMileCardContract(ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean
        Return MClient.GetOwnerMileCardContract(Me, contractCompanyCode, contractCode)
    End Function
    ''' <summary>
    ''' Four ByRef outputs, two for the owner's codes and two for the contract's, are all filled by
    ''' MClient.
    ''' </summary>
    Public Function GetLinkedMileCardContract(ByRef ownerCompanyCode As String, ByRef ownerCode As String, ByRef contractCompanyCode As String, ByRef contractCode As String) As Boolean
        Return MClient.GetLinkedMileCardContract(Me, ownerCompanyCode, ownerCode, contractCompanyCode, contractCode)
    End Function

    ''' <summary>
    ''' The list is passed ByRef, so MClient may replace the caller's list object as well as add to
    ''' it.
    ''' </summary>
    Public Function FindAllLinkedMilesBadgeHisto(ByRef linkedMilesBadgeHisto As List(Of GBadgeHisto)) As Boolean
        Return MClient.FindAllLinkedMilesBadgeHisto(Me, linkedMilesBadgeHisto)
    End Function

    Public Function GetMilesAmountBeforeDate(ByVal minDate As GBDate) As Integer
        Return MClient.GetMilesAmountBeforeDate(Me, minDate)
    End Function

    ''' <summary>
    ''' GCommit is ByRef here, unlike in AddNew, Update and Delete.
    ''' </summary>
    Public Function DeleteAllMilesHistoOfClient(ByRef GCommit As Boolean) As Boolean
        Return MClient.DeleteAllMilesHistoOfClient(Me, GCommit)
    End Function

    ''' <summary>
    ''' fromDate is a plain Date rather than a GBDate, and the excluded cash-desk code and
    ''' connection pass straight through to MClient.
    ''' </summary>
    Public Function GetAllMileHistoFromDate(ByVal fromDate As Date, ByVal excludedCashDeskCode As GBString, ByVal MyMDB As GMDB) As List(Of GMileHisto)
        Return MClient.GetAllMileHistoFromDate(Me, fromDate, excludedCashDeskCode, MyMDB)
    End Function

End Class
