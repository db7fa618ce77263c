''' <summary>
''' Holds one cashier record as a set of wrapped field values, whose defaults are set in New through
''' Class_Initialize_Renamed. AddNew, Update and Delete first run their validation chain, then call
''' GGlobal.MCashier, wrapping that call in a GGlobal.MDB transaction when GCommit is True. A
''' validation failure calls GGlobal.GDI.Error.Init with an Error_Renamed member and returns False;
''' nothing is thrown. Allow grants access in three ways: super-admin, admin checked against the
''' company, or the attached profile. Shared helpers build item lists of the cashiers of one
''' company.
''' </summary>
Public Class GCashier
    'local copy
    Private mvarProfile As GSafe.GProfile
    Private mvarStatus As Byte
    ''' <summary>
    ''' Calendar_Code, Calendar_CompanyCode and Calendar_Type are kept together; ValidateCalendar
    ''' checks the company part, and ValidateActivity runs only when the code part is non-empty.
    ''' </summary>
    Private mvarCalendar_Code As GBasic.GBString
    Private mvarCalendar_CompanyCode As GBasic.GBString
    Private mvarCalendar_Type As GBasic.GBEnum
    Private mvarStartCash As GBasic.GBDouble
    Private mvarAmountMonitoring As GBasic.GBBoolean
    Private mvarExternalRef As GBasic.GBString
    Private mvarEndDate As GBasic.GBDate
    Private mvarStartDate As GBasic.GBDate
    Private mvarPortableNumber As GBasic.GBString
    Private mvarCompanyCode As GBasic.GBString
    Private mvarJob As GBasic.GBString
    Private mvarSurname As GBasic.GBString
    Private mvarPassword As GBasic.GBString
    Private mvarUpdateDate As GBasic.GBDate
    Private mvarInsertDate As GBasic.GBDate
    Private mvarValid As GBasic.GBBoolean
    Private mvarComment As GBasic.GBString
    Private mvarMail As GBasic.GBString
    Private mvarFaxNumber As GBasic.GBString
    Private mvarTelephonNumber As GBasic.GBString
    Private mvarName As GBasic.GBString
    Private mvarCode As GBasic.GBString
    ''' <summary>
    ''' Profile_Code and Profile_CompanyCode are separate from mvarProfile and are what Mandatory
    ''' and ValidateProfile check.
    ''' </summary>
    Private mvarProfile_Code As GBasic.GBString
    Private mvarProfile_CompanyCode As GBasic.GBString
#If Not EXCLUDE_MAILADVERT Then
    ''' <summary>
    ''' Each of the four settings holds one EMailAdvertType value and defaults to None in
    ''' Class_Initialize_Renamed.
    ''' </summary>
    Private mvarMailAdvertExport As EMailAdvertType
    Private mvarMailAdvertDTA As EMailAdvertType
    Private mvarMailAdvertCompta As EMailAdvertType
    Private mvarMailAdvertRide As EMailAdvertType
#End If
    ''' <summary>
    ''' These two code/password pairs are compared against mvarCode and mvarPassword in IsAdmin and
    ''' IsSuperAdmin; IsAdminPassword checks only the ADMIN password.
    ''' </summary>
    Private Const CUADMINCODE As String = "ADMIN"
    Private Const CUADMINPASSWORD As String = "ADMIN_PASSWORD_PLACEHOLDER"
    Private Const CUSADMNCODE As String = "SADM"
    Private Const CUSADMNPASSWORD As String = "SADM_PASSWORD_PLACEHOLDER"

    ''' <summary>
    ''' The text from CompanyCode.VBtoSQLEgal is appended straight after the column name, so it must
    ''' supply both the comparison and the value. Rows come back ordered by company and then code.
    ''' </summary>
    Public Shared Function MakeItemList(ByVal CompanyCode As GBasic.GBString) As GBasic.GItemList
        Dim sql As String
        sql = "SELECT CompanyCode, Code, Name"
        sql = sql + " FROM Cashier"
        sql = sql + " WHERE CompanyCode" + CompanyCode.VBtoSQLEgal
        sql = sql + " ORDER BY CompanyCode,Code"
        Return GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, False, False, sql, "Code", "CompanyCode", "Name", True, 5)
    End Function

    ''' <summary>
    ''' Runs the same query as MakeItemList; only the second and ninth arguments passed to
    ''' MakeListCodeAndCompany differ (True/False here against False/True there).
    ''' </summary>
    Public Shared Function MakeItemListWithoutCode(ByVal CompanyCode As GBasic.GBString, ByVal WithSuppliers As Boolean) As GBasic.GItemList
        Dim sql As String
        sql = "SELECT CompanyCode, Code, Name"
        sql = sql + " FROM Cashier"
        sql = sql + " WHERE CompanyCode" + CompanyCode.VBtoSQLEgal
        sql = sql + " ORDER BY CompanyCode, Code"
        Return GBasic.GItemList.MakeListCodeAndCompany(GGlobal.MDB, True, False, sql, "Code", "CompanyCode", "Name", False, 5)
    End Function

#If Not EXCLUDE_MAILADVERT Then
    ''' <summary>
    ''' All has the value 3, which equals OKOnly Or ErrorOnly numerically.
    ''' </summary>
    Public Enum EMailAdvertType
        None = 0
        OKOnly = 1
        ErrorOnly = 2
        All = 3
    End Enum

    Public Property MailAdvertExport() As EMailAdvertType
        Get
            MailAdvertExport = mvarMailAdvertExport
        End Get
        Set(ByVal Value As EMailAdvertType)
            mvarMailAdvertExport = Value
        End Set
    End Property

    Public Property MailAdvertDTA() As EMailAdvertType
        Get
            MailAdvertDTA = mvarMailAdvertDTA
        End Get
        Set(ByVal Value As EMailAdvertType)
            mvarMailAdvertDTA = Value
        End Set
    End Property

    Public Property MailAdvertCompta() As EMailAdvertType
        Get
            MailAdvertCompta = mvarMailAdvertCompta
        End Get
        Set(ByVal Value As EMailAdvertType)
            mvarMailAdvertCompta = Value
        End Set
    End Property

    Public Property MailAdvertRide() As EMailAdvertType
        Get
            MailAdvertRide = mvarMailAdvertRide
        End Get
        Set(ByVal Value As EMailAdvertType)
            mvarMailAdvertRide = Value
        End Set
    End Property
#End If

    ''' <summary>
    ''' Read-only: mvarProfile is assigned only in New, so Disconnect and Allow always reach the
    ''' profile object created there.
    ''' </summary>
    Public ReadOnly Property Profile() As GSafe.GProfile
        Get
            Profile = mvarProfile
        End Get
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

    Public Property EndDate() As GBasic.GBDate
        Get
            EndDate = mvarEndDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarEndDate = Value
        End Set
    End Property

    Public Property StartDate() As GBasic.GBDate
        Get
            StartDate = mvarStartDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarStartDate = Value
        End Set
    End Property

    Public Property PortableNumber() As GBasic.GBString
        Get
            PortableNumber = mvarPortableNumber
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPortableNumber = Value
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

    Public Property Job() As GBasic.GBString
        Get
            Job = mvarJob
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarJob = Value
        End Set
    End Property

    Public Property Surname() As GBasic.GBString
        Get
            Surname = mvarSurname
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarSurname = Value
        End Set
    End Property

    Public Property Password() As GBasic.GBString
        Get
            Password = mvarPassword
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarPassword = Value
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

    Public Property InsertDate() As GBasic.GBDate
        Get
            InsertDate = mvarInsertDate
        End Get
        Set(ByVal Value As GBasic.GBDate)
            mvarInsertDate = Value
        End Set
    End Property

    Public Property Valid() As GBasic.GBBoolean
        Get
            Valid = mvarValid
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarValid = Value
        End Set
    End Property

    Public Property Comment() As GBasic.GBString
        Get
            Comment = mvarComment
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarComment = Value
        End Set
    End Property

    Public Property Mail() As GBasic.GBString
        Get
            Mail = mvarMail
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarMail = Value
        End Set
    End Property

    Public Property FaxNumber() As GBasic.GBString
        Get
            FaxNumber = mvarFaxNumber
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarFaxNumber = Value
        End Set
    End Property

    Public Property TelephonNumber() As GBasic.GBString
        Get
            TelephonNumber = mvarTelephonNumber
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarTelephonNumber = Value
        End Set
    End Property

    Public Property Name() As GBasic.GBString
        Get
            Name = mvarName
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarName = Value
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

    Public Property Calendar_CompanyCode() As GBasic.GBString
        Get
            Calendar_CompanyCode = mvarCalendar_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_CompanyCode = Value
        End Set
    End Property

    Public Property Calendar_Code() As GBasic.GBString
        Get
            Calendar_Code = mvarCalendar_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarCalendar_Code = Value
        End Set
    End Property

    Public Property Calendar_Type() As GBasic.GBEnum
        Get
            Calendar_Type = mvarCalendar_Type
        End Get
        Set(ByVal Value As GBasic.GBEnum)
            mvarCalendar_Type = Value
        End Set
    End Property

    Public Property StartCash() As GBasic.GBDouble
        Get
            StartCash = mvarStartCash
        End Get
        Set(ByVal Value As GBasic.GBDouble)
            mvarStartCash = Value
        End Set
    End Property

    Public Property AmountMonitoring() As GBasic.GBBoolean
        Get
            AmountMonitoring = mvarAmountMonitoring
        End Get
        Set(ByVal Value As GBasic.GBBoolean)
            mvarAmountMonitoring = Value
        End Set
    End Property

    Public Property Profile_CompanyCode() As GBasic.GBString
        Get
            Profile_CompanyCode = mvarProfile_CompanyCode
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProfile_CompanyCode = Value
        End Set
    End Property

    Public Property Profile_Code() As GBasic.GBString
        Get
            Profile_Code = mvarProfile_Code
        End Get
        Set(ByVal Value As GBasic.GBString)
            mvarProfile_Code = Value
        End Set
    End Property


    ''' <summary>
    ''' Validation runs before any transaction is opened, so invalid data never starts one. With
    ''' GCommit True, EndTransaction is called whenever validation passed, even if BeginTransaction
    ''' returned False, and it receives the final outcome. For example, if the begin succeeds and
    ''' AddNewCashier fails, EndTransaction(False) is called. With GCommit False, the caller owns
    ''' any surrounding transaction.
    ''' </summary>
    Public Function AddNew(ByRef GCommit As Boolean) As Boolean
        AddNew = False
        If ValidateAddNew() Then
            If GCommit Then
                AddNew = GGlobal.MDB.BeginTransaction
            Else
                AddNew = True
            End If
            If AddNew Then
                AddNew = GGlobal.MCashier.AddNewCashier(Me, False)
            End If
            If GCommit Then GGlobal.MDB.EndTransaction(AddNew)
        End If
    End Function

    ''' <summary>
    ''' ValidateDelete always returns True, so a delete is decided only by BeginTransaction and
    ''' DeleteCashier. EndTransaction gets the outcome in the same way as in AddNew.
    ''' </summary>
    Public Function Delete(ByRef GCommit As Boolean) As Boolean
        Delete = False
        If ValidateDelete() Then
            If GCommit Then
                Delete = GGlobal.MDB.BeginTransaction
            Else
                Delete = True
            End If
            If Delete Then
                Delete = GGlobal.MCashier.DeleteCashier(Me, False)
            End If
            If GCommit Then GGlobal.MDB.EndTransaction(Delete)
        End If
    End Function

    ''' <summary>
    ''' Unlike AddNew and Delete, EndTransaction is called here only when BeginTransaction
    ''' succeeded, because the call sits inside the second If.
    ''' </summary>
    Public Function Update(ByRef GCommit As Boolean) As Boolean
        Update = ValidateUpdate()
        If Update Then
            If GCommit Then
                Update = GGlobal.MDB.BeginTransaction
            End If
            If Update Then
                Update = GGlobal.MCashier.UpdateCashier(Me, False)
                If GCommit Then GGlobal.MDB.EndTransaction(Update)
            End If
        End If
    End Function

    ''' <summary>
    ''' Delegates straight to GGlobal.MCashier; several cashiers can share one external reference,
    ''' hence the collection.
    ''' </summary>
    Public Shared Function FindByExternalRef(ByVal ExternalRef As GBasic.GBString) As GBasic.GGenericCollection(Of GCashier)
        Return GGlobal.MCashier.FindCashierByExternalRef(ExternalRef)
    End Function

    ''' <summary>
    ''' A cashier without a calendar code always passes. Otherwise the result is whatever
    ''' FindPeriodType returns for this cashier at the current time, and a failure also records
    ''' EValidateActivity.
    ''' </summary>
    Public Function ValidateActivity() As Boolean
        Dim ls_begin As GBasic.GBDate
        Dim loPeriodType As GPeriodType
        ValidateActivity = True
        ls_begin = New GBasic.GBDate(Now)
        If mvarCalendar_Code.Value <> "" Then
            loPeriodType = New GPeriodType
            ValidateActivity = GGlobal.MCashier.FindPeriodType(Me, ls_begin, loPeriodType)
            If Not ValidateActivity Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EValidateActivity, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateActivity", "", "", 0, "")
            End If
        End If
    End Function

    ''' <summary>
    ''' Compares the given text only with the ADMIN password constant; the code is not checked.
    ''' </summary>
    Public Shared Function IsAdminPassword(ByVal password As String) As Boolean
        Return (password = CUADMINPASSWORD)
    End Function

    ''' <summary>
    ''' A super-admin also counts as admin. The check has a side effect: when the result is True and
    ''' Name is empty, Name is filled with the message text found for EAdminName, so later callers
    ''' see a display name.
    ''' </summary>
    Public Function IsAdmin() As Boolean
        IsAdmin = IsSuperAdmin()
        If Not IsAdmin Then IsAdmin = ((mvarCode.Value = CUADMINCODE) And (mvarPassword.Value = CUADMINPASSWORD))
        If IsAdmin Then If mvarName.Value = "" Then mvarName.Value = GGlobal.MMessage.FindMessage(28, Error_Renamed.EAdminName)
    End Function

    ''' <summary>
    ''' Both code and password must match the SADM pair exactly; the Valid flag and the profile are
    ''' not consulted.
    ''' </summary>
    Public Function IsSuperAdmin() As Boolean
        IsSuperAdmin = ((mvarCode.Value = CUSADMNCODE) And (mvarPassword.Value = CUSADMNPASSWORD))
    End Function

    ''' <summary>
    ''' Passes the call on to the profile; no field of this cashier is changed.
    ''' </summary>
    Public Sub Disconnect()
        Profile.Disconnect()
    End Sub

    ''' <summary>
    ''' Compares only the Value strings, and an empty stored password matches an empty argument.
    ''' Password is passed ByRef but is only read.
    ''' </summary>
    Public Function ValidatePassword(ByRef Password As GBasic.GBString) As Boolean
        If mvarPassword.Value = Password.Value Then
            ValidatePassword = True
        Else
            ValidatePassword = False
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EValidatePassword, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidatePassword", "", "", 0, "")
        End If
    End Function

    ''' <summary>
    ''' Despite the name, only the Valid flag is tested here; StartDate and EndDate are not
    ''' compared.
    ''' </summary>
    Public Function ValidateDate() As Boolean
        If Not mvarValid.Value Then
            ValidateDate = False
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EValidateFlag, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateDate", "", "", 0, "")
        Else
            ValidateDate = True
        End If
    End Function

    ''' <summary>
    ''' Checks run in a fixed order. A super-admin is always allowed. An admin is checked against
    ''' the company found for CompanyCode, and if no company is found the service is allowed. Every
    ''' other cashier depends on Profile.Allow. Because IsAdmin runs here, it can also fill an empty
    ''' Name.
    ''' </summary>
    Public Function Allow(ByRef ps_serviceCode As String) As Boolean
        If IsSuperAdmin() Then
            Allow = True
        ElseIf IsAdmin() Then
            Dim lo_company As GCompany
            lo_company = GDataProxy.GetCompany(CompanyCode)
            Allow = (lo_company Is Nothing) OrElse lo_company.Allow(ps_serviceCode)
        Else
            Allow = Profile.Allow(ps_serviceCode)
        End If
    End Function

    ''' <summary>
    ''' Members are numbered implicitly from 0, from EMandatoryCode to EAdminName. They are passed
    ''' as message identifiers to Error.Init and FindMessage, so reordering them changes which
    ''' message is shown.
    ''' </summary>
    Private Enum Error_Renamed
        EMandatoryCode
        EMandatoryCompanyCode
        EValidateActivity
        EValidateCalendar
        EMandatoryName
        EMandatoryProfile
        EValidateProfile
        EValidatePassword
        EValidateFlag
        EValidateDate
        EAdminName
    End Enum

    ''' <summary>
    ''' Each check after the first is guarded by lb_test, so only the first missing field records an
    ''' error. For example, with both Code and Name empty, only EMandatoryCode is reported.
    ''' </summary>
    Private Function Mandatory() As Boolean
        Dim lb_test As Boolean
        lb_test = True
        If mvarCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EMandatoryCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
            lb_test = False
        End If
        If lb_test And mvarCompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EMandatoryCompanyCode, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
            lb_test = False
        End If
        ' Fails only when both profile fields are empty; a profile code without its company code,
        ' or the reverse, passes this check.
        If lb_test And mvarProfile_Code.Value = "" And mvarProfile_CompanyCode.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EMandatoryProfile, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
            lb_test = False
        End If
        If lb_test And mvarName.Value = "" Then
            GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EMandatoryName, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "Mandatory", "", "", 0, "")
            lb_test = False
        End If
        Mandatory = lb_test
    End Function


    ''' <summary>
    ''' An empty calendar company code passes. Otherwise it must equal CompanyCode exactly:
    ''' CompanyCode "A" with Calendar_CompanyCode "B" fails and records EValidateCalendar.
    ''' </summary>
    Private Function ValidateCalendar() As Boolean
        Dim lb_test As Boolean
        lb_test = True
        If mvarCalendar_CompanyCode.Value <> "" Then
            If mvarCompanyCode.Value <> mvarCalendar_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EValidateCalendar, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateCalendar", "", "", 0, "")
                lb_test = False
            End If
        End If
        ValidateCalendar = lb_test
    End Function

    ''' <summary>
    ''' Same rule as ValidateCalendar, applied to Profile_CompanyCode; an empty value passes.
    ''' </summary>
    Private Function ValidateProfile() As Boolean
        Dim lb_test As Boolean

        lb_test = True
        If mvarProfile_CompanyCode.Value <> "" Then
            If mvarCompanyCode.Value <> mvarProfile_CompanyCode.Value Then
                GGlobal.GDI.Error.Init(GGlobal.MMessage, 28, Error_Renamed.EValidateProfile, GBasic.GDeclaration.EErrorLevel.ELError, "GCashier", "ValidateProfile", "", "", 0, "")
                lb_test = False
            End If
        End If
        ValidateProfile = lb_test
    End Function

    Private Function ValidateDelete() As Boolean
        ValidateDelete = True
    End Function

    ''' <summary>
    ''' Mandatory, ValidateCalendar and ValidateProfile run in turn and stop at the first failure,
    ''' so at most one error is recorded per call.
    ''' </summary>
    Private Function ValidateUpdate() As Boolean
        Dim lb_test As Boolean
        lb_test = Mandatory()
        If lb_test Then
            lb_test = ValidateCalendar()
        End If
        If lb_test Then
            lb_test = ValidateProfile()
        End If
        ValidateUpdate = lb_test
    End Function

    ''' <summary>
    ''' Uses the same chain as ValidateUpdate, so inserts and updates enforce identical rules.
    ''' </summary>
    Private Function ValidateAddNew() As Boolean
        Dim lb_test As Boolean
        lb_test = Mandatory()
        If lb_test Then
            lb_test = ValidateCalendar()
        End If
        If lb_test Then
            lb_test = ValidateProfile()
        End If
        ValidateAddNew = lb_test
    End Function

    ''' <summary>
    ''' Sets every wrapped field through .Value, so it must run only after New has created each
    ''' wrapper object. Dates other than EndDate start at the current time, and EndDate starts null.
    ''' Status starts at 1 and Valid at True, so a new cashier passes ValidateDate.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        mvarAmountMonitoring.Value = False
        mvarCalendar_Code.Value = ""
        mvarCalendar_CompanyCode.Value = ""
        mvarCalendar_Type.Value = (0)
        mvarCode.Value = ""
        mvarComment.Value = ""
        mvarCompanyCode.Value = ""
        mvarEndDate.SetDateNull()
        mvarExternalRef.Value = ""
        mvarFaxNumber.Value = ""
        mvarInsertDate.Value = Now
        mvarJob.Value = ""
        mvarMail.Value = ""
        mvarName.Value = ""
        mvarPassword.Value = ""
        mvarPortableNumber.Value = ""
        mvarProfile_Code.Value = ""
        mvarProfile_CompanyCode.Value = ""
        mvarStartCash.Value = (0)
        mvarStartDate.Value = Now
        mvarStatus = CByte(1)
        mvarSurname.Value = ""
        mvarTelephonNumber.Value = ""
        mvarUpdateDate.Value = Now
        mvarValid.Value = True
#If Not EXCLUDE_MAILADVERT Then
        mvarMailAdvertCompta = EMailAdvertType.None
        mvarMailAdvertDTA = EMailAdvertType.None
        mvarMailAdvertExport = EMailAdvertType.None
        mvarMailAdvertRide = EMailAdvertType.None
#End If
    End Sub

    ''' <summary>
    ''' All wrapper objects, including the profile, are created first and only then given their
    ''' defaults. Calling Class_Initialize_Renamed earlier would dereference fields that are still
    ''' Nothing.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        mvarProfile = New GSafe.GProfile
        mvarCalendar_Code = New GBasic.GBString
        mvarCalendar_CompanyCode = New GBasic.GBString
        mvarCalendar_Type = New GBasic.GBEnum
        mvarStartCash = New GBasic.GBDouble
        mvarAmountMonitoring = New GBasic.GBBoolean
        mvarExternalRef = New GBasic.GBString
        mvarEndDate = New GBasic.GBDate
        mvarStartDate = New GBasic.GBDate
        mvarPortableNumber = New GBasic.GBString
        mvarCompanyCode = New GBasic.GBString
        mvarJob = New GBasic.GBString
        mvarSurname = New GBasic.GBString
        mvarPassword = New GBasic.GBString
        mvarUpdateDate = New GBasic.GBDate
        mvarInsertDate = New GBasic.GBDate
        mvarValid = New GBasic.GBBoolean
        mvarComment = New GBasic.GBString
        mvarMail = New GBasic.GBString
        mvarFaxNumber = New GBasic.GBString
        mvarTelephonNumber = New GBasic.GBString
        mvarName = New GBasic.GBString
        mvarCode = New GBasic.GBString
        mvarProfile_Code = New GBasic.GBString
        mvarProfile_CompanyCode = New GBasic.GBString
        Class_Initialize_Renamed()
    End Sub
End Class
